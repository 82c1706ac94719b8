' Stand-in for the maker's host configuration (CoreFoundation.Estuder: CLS_MENU, CLS_MenuInfo, CLS_RibbonConfiguration,
' CLS_RibbonConfigurationInfo, CLS_ClientConfiguration, CLS_EstuderConfigurationInfo; not available here): plain
' storage in MariaDB (dbmenu, dbribbon, dbclient_config), only the members the project calls.
Imports LORVAVEX.HostStandIn
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects

Namespace LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects

    ''' <summary>A host menu entry: a sub-menu (no OptionType) or an option (SUBSET, REPORTE, INTEGRADOR, EXE).</summary>
    Public Class CLS_MenuInfo
        Public Property Id As Integer
        ''' <summary>0 is the menu root.</summary>
        Public Property ParentId As Integer
        Public Property OptionName As String = ""
        Public Property ProgramCode As String = ""
    End Class

    ''' <summary>A node of the host's ribbon: root (ItemType 0), group (1) or an item that runs a menu option (2).</summary>
    Public Class CLS_RibbonConfigurationInfo
        Public Property Id As Integer
        Public Property Descripcion As String = ""
        Public Property ParentId As Integer
        Public Property Order As Integer
        Public Property ItemType As Integer
        Public Property MenuOptionId As Integer
        Public Property ProgramCode As String = ""
    End Class

    ''' <summary>The host's client settings (mail server).</summary>
    Public Class CLS_EstuderConfigurationInfo
        Public Property SmtpServer As String = ""
        Public Property SmtpPort As Integer = 25
        Public Property SmtpLogin As String = ""
        Public Property SmtpPass As String = ""
        Public Property SmtpSSL As Boolean
    End Class

End Namespace

Namespace LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer

    Public Class CLS_MENU

        ''' <summary>Menu entries under ParentId (0: the roots) matching the ProgramCode and OptionName that are set.</summary>
        Public Function FindBy(ByVal Criteria As CLS_MenuInfo) As List(Of CLS_MenuInfo)
            Db.Ensure("dbmenu")
            Dim where As New System.Text.StringBuilder("WHERE 1 = 1")
            Dim args As New List(Of Object)
            Db.AddCriterion(where, args, "id", Criteria.Id)
            Db.AddCriterion(where, args, "program_code", Criteria.ProgramCode)
            Db.AddCriterion(where, args, "option_name", Criteria.OptionName)
            where.Append(" AND parent_id = @parent")
            args.Add("@parent")
            args.Add(Criteria.ParentId)
            Dim result As New List(Of CLS_MenuInfo)
            For Each r As DataRow In Db.Table("SELECT * FROM dbmenu " & where.ToString & " ORDER BY id", args.ToArray).Rows
                result.Add(New CLS_MenuInfo With {
                    .Id = Db.AsInt(r("id")), .ParentId = Db.AsInt(r("parent_id")), .OptionName = Db.AsStr(r("option_name")),
                    .ProgramCode = Db.AsStr(r("program_code"))})
            Next
            Return result
        End Function

        ''' <summary>Adds a sub-menu under ParentId (0 = root); returns its Id.</summary>
        Public Function CreateMenuItem(ByVal ParentId As Integer, ByVal Name As String, ByVal Description As String, ByVal ProgramCode As String) As Integer
            Return Add(ParentId, Name, Description, "", "", "", Nothing, "", ProgramCode, "")
        End Function

        ''' <summary>Adds an option that opens a framework element (SUBSET, REPORTE, INTEGRADOR) by its Id.</summary>
        Public Function CreateMenuOption(ByVal ParentId As Integer, ByVal Name As String, ByVal Description As String, ByVal OptionType As String,
                                         ByVal OptionTypeId As Integer, ByVal Image As Byte(), ByVal ToolTip As String,
                                         ByVal ProgramCode As String, ByVal Comment As String) As Integer
            Return Add(ParentId, Name, Description, OptionType, OptionTypeId.ToString, "", Image, ToolTip, ProgramCode, Comment)
        End Function

        ''' <summary>Adds an option that starts a program (EXE) with a parameter line (&amp;USR &amp;PASS KEY ...).</summary>
        Public Function CreateMenuOption(ByVal ParentId As Integer, ByVal Name As String, ByVal Description As String, ByVal OptionType As String,
                                         ByVal ProgramName As String, ByVal Parameters As String, ByVal Image As Byte(), ByVal ToolTip As String,
                                         ByVal ProgramCode As String, ByVal Comment As String) As Integer
            Return Add(ParentId, Name, Description, OptionType, ProgramName, Parameters, Image, ToolTip, ProgramCode, Comment)
        End Function

        Private Function Add(ByVal ParentId As Integer, ByVal Name As String, ByVal Description As String, ByVal OptionType As String,
                             ByVal OptionTypeId As String, ByVal Parameters As String, ByVal Image As Byte(), ByVal ToolTip As String,
                             ByVal ProgramCode As String, ByVal Comment As String) As Integer
            Db.Ensure("dbmenu")
            Return Db.Insert("INSERT INTO dbmenu (parent_id, option_name, description, option_type, option_type_id, parameters, image, tooltip, " &
                             "program_code, comment) VALUES (@p, @n, @d, @t, @tid, @par, @img, @tt, @pc, @c)",
                             "@p", ParentId, "@n", Name, "@d", Description, "@t", OptionType, "@tid", OptionTypeId, "@par", Parameters,
                             "@img", Image, "@tt", ToolTip, "@pc", ProgramCode, "@c", Comment)
        End Function

    End Class

    Public Class CLS_RibbonConfiguration

        ''' <summary>Every ribbon node: Id, Description, ParentId, Order, ItemType, MenuOptionId, ProgramCode.</summary>
        Public Function GetSimpleTable() As DataTable
            Db.Ensure("dbribbon")
            Return Db.Table("SELECT id AS Id, description AS Description, parent_id AS ParentId, order_index AS `Order`, item_type AS ItemType, " &
                            "menu_option_id AS MenuOptionId, program_code AS ProgramCode FROM dbribbon ORDER BY id")
        End Function

        ''' <summary>The menu options (entries with an option type): column 0 the option's Id, column 1 (Opcion) its caption.</summary>
        Public Function GetOptionMenu() As DataTable
            Db.Ensure("dbmenu")
            Return Db.Table("SELECT id AS Id, option_name AS Opcion FROM dbmenu WHERE option_type <> '' ORDER BY id")
        End Function

        ''' <summary>Adds a root or group node; returns its Id.</summary>
        Public Function InsertParent(ByVal Info As CLS_RibbonConfigurationInfo) As Integer
            Return Add(Info)
        End Function

        ''' <summary>Adds an item node that runs a menu option; returns its Id.</summary>
        Public Function InsertChild(ByVal Info As CLS_RibbonConfigurationInfo) As Integer
            Return Add(Info)
        End Function

        Private Function Add(ByVal Info As CLS_RibbonConfigurationInfo) As Integer
            Db.Ensure("dbribbon")
            Info.Id = Db.Insert("INSERT INTO dbribbon (parent_id, description, order_index, item_type, menu_option_id, program_code) " &
                                "VALUES (@p, @d, @o, @t, @m, @pc)",
                                "@p", Info.ParentId, "@d", Info.Descripcion, "@o", Info.Order, "@t", Info.ItemType,
                                "@m", Info.MenuOptionId, "@pc", Info.ProgramCode)
            Return Info.Id
        End Function

    End Class

    ''' <summary>The host's client settings, one row of dbclient_config.</summary>
    Public Class CLS_ClientConfiguration

        ''' <summary>The mail settings of the first dbclient_config row (empty settings when there is none).</summary>
        Public Function GetConfig() As CLS_EstuderConfigurationInfo
            Db.Ensure("dbclient_config")
            Dim info As New CLS_EstuderConfigurationInfo
            Dim dt As DataTable = Db.Table("SELECT * FROM dbclient_config ORDER BY id LIMIT 1")
            If dt.Rows.Count > 0 Then
                Dim r As DataRow = dt.Rows(0)
                info.SmtpServer = Db.AsStr(r("smtp_server"))
                info.SmtpPort = Db.AsInt(r("smtp_port"))
                info.SmtpLogin = Db.AsStr(r("smtp_login"))
                info.SmtpPass = Db.AsStr(r("smtp_pass"))
                info.SmtpSSL = Db.AsBool(r("smtp_ssl"))
            End If
            Return info
        End Function

        ''' <summary>Registers the host window's background image file.</summary>
        Public Sub InstallBackgroundImage(ByVal FilePath As String)
            Db.Ensure("dbclient_config")
            If Db.AsInt(Db.Scalar("SELECT COUNT(*) FROM dbclient_config")) = 0 Then
                Db.NonQuery("INSERT INTO dbclient_config (background_image) VALUES (@f)", "@f", FilePath)
            Else
                Db.NonQuery("UPDATE dbclient_config SET background_image = @f ORDER BY id LIMIT 1", "@f", FilePath)
            End If
        End Sub

    End Class

End Namespace

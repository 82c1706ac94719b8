Imports MySqlConnector
Imports LORVAVEX.MINETRA.Satelites.Compras

''' <summary>
''' The database the tests run against (INVENT_CONNECTION, else invent_test on this machine): made
''' anew once, then CHK and CHKCOM build the module in it through the program's own options.
''' </summary>
Public Class ModuleDatabase
    Public ReadOnly ChkMessages As List(Of String)
    Public ReadOnly ChkComMessages As List(Of String)
    ''' <summary>What CHK and CHKCOM registered after the first run, and after a second one.</summary>
    Public ReadOnly Registered, RegisteredAgain As String
    Public ReadOnly SecondRunMessages As New List(Of String)

    Public Sub New()
        Dim conn = Environment.GetEnvironmentVariable("INVENT_CONNECTION")
        If String.IsNullOrEmpty(conn) Then
            conn = "Server=127.0.0.1;Port=3306;Database=invent_test;User ID=invent;Password=invent;"
            Environment.SetEnvironmentVariable("INVENT_CONNECTION", conn)
        End If
        Dim server As New MySqlConnectionStringBuilder(conn)
        Dim name = server.Database
        server.Database = ""
        Using c As New MySqlConnection(server.ConnectionString)
            c.Open()
            Using cmd As New MySqlCommand(String.Format("DROP DATABASE IF EXISTS `{0}`; CREATE DATABASE `{0}`", name), c)
                cmd.ExecuteNonQuery()
            End Using
        End Using
        ChkMessages = RunOption("CHK")
        ChkComMessages = RunOption("CHKCOM")
        Registered = Registrations()
        SecondRunMessages.AddRange(RunOption("CHK"))
        SecondRunMessages.AddRange(RunOption("CHKCOM"))
        RegisteredAgain = Registrations()
    End Sub

    Private Shared Function Registrations() As String
        Return CStr(Scalar("SELECT CONCAT_WS(',', (SELECT COUNT(*) FROM dbconf_bloq), (SELECT COUNT(*) FROM dbtemplate_fields), " &
            "(SELECT COUNT(*) FROM dbmenu), (SELECT COUNT(*) FROM dbribbon), (SELECT COUNT(*) FROM dbreports), (SELECT COUNT(*) FROM dbsubsets), " &
            "(SELECT COUNT(*) FROM dbtab_est), (SELECT COUNT(*) FROM dbalertas), (SELECT COUNT(*) FROM dbtemplate_filters), (SELECT COUNT(*) FROM INV_DepartamentosENC))"))
    End Function

    ''' <summary>Runs a menu option as Invent.exe USER PASS KEY p1.. does; returns the messages it showed.</summary>
    Public Shared Function RunOption(ByVal key As String, ParamArray params As String()) As List(Of String)
        Return RunOption(key, Nothing, params)
    End Function

    ''' <summary>The same, handing each window the option opens to onForm.</summary>
    Public Shared Function RunOption(ByVal key As String, ByVal onForm As Action(Of Form), ParamArray params As String()) As List(Of String)
        Using user As New ScreenUser(onForm)
            Dim opt As New Classes.CLS_MenuOption(key)
            opt.ParameterList.AddRange(params)
            opt.PerformOption()
            If user.Failure IsNot Nothing Then Throw New Exception(key & ": " & user.Failure.Message, user.Failure)
            Return user.Messages
        End Using
    End Function

    Public Shared ReadOnly Property Connection As String
        Get
            Return Environment.GetEnvironmentVariable("INVENT_CONNECTION")
        End Get
    End Property

    ''' <summary>Reads rows straight from the database, to check what a job wrote.</summary>
    Public Shared Function Table(ByVal sql As String, ParamArray values As Object()) As DataTable
        Using c As New MySqlConnection(Connection)
            c.Open()
            Using cmd As New MySqlCommand(sql, c)
                For i = 0 To values.Length - 1
                    cmd.Parameters.AddWithValue("@p" & i, values(i))
                Next
                Dim dt As New DataTable
                dt.Load(cmd.ExecuteReader())
                Return dt
            End Using
        End Using
    End Function

    Public Shared Function Scalar(ByVal sql As String, ParamArray values As Object()) As Object
        Dim dt = Table(sql, values)
        Return If(dt.Rows.Count = 0, Nothing, dt.Rows(0)(0))
    End Function
End Class

<CollectionDefinition("Module")>
Public Class ModuleCollection
    Implements ICollectionFixture(Of ModuleDatabase)
End Class

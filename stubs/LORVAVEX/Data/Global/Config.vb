' Stand-in for LORVAVEX.PROCNASA.GLOBAL of the maker's framework (not available here): the connection setting and
' the signed-in user, only the members the project calls.
Imports System.Configuration

Namespace LORVAVEX.PROCNASA.[GLOBAL]

    ''' <summary>
    ''' The system database's connection string: env var INVENT_CONNECTION, else the program's app setting
    ''' SystemConnectionString (002's app.config).
    ''' </summary>
    Public Class CLS_GlobalConfig
        Public Const ConnectionEnvironmentVariable As String = "INVENT_CONNECTION"
        Public Const ConnectionSettingName As String = "SystemConnectionString"

        Public ReadOnly Property SystemConnectionString As String
            Get
                Dim value As String = Environment.GetEnvironmentVariable(ConnectionEnvironmentVariable)
                If String.IsNullOrEmpty(value) Then value = ConfigurationManager.AppSettings(ConnectionSettingName)
                If String.IsNullOrEmpty(value) Then
                    Dim cs As ConnectionStringSettings = ConfigurationManager.ConnectionStrings(ConnectionSettingName)
                    If cs IsNot Nothing Then value = cs.ConnectionString
                End If
                If String.IsNullOrEmpty(value) Then
                    Throw New ConfigurationErrorsException(String.Format("Falta la configuración {0} (o la variable de entorno {1}).", ConnectionSettingName, ConnectionEnvironmentVariable))
                End If
                Return value
            End Get
        End Property
    End Class

    ''' <summary>The user the host started the program for.</summary>
    Public Class CLS_UsuarioSesion
        Public Property Login As String
        Public Property Iniciales As String
    End Class

    ''' <summary>The framework's globals (callers write CONFIG.SystemConnectionString, GLOBAL.CONFIG IsNot Nothing, gUsuario.Login).</summary>
    Public Module ModGlobal
        Public ReadOnly CONFIG As New CLS_GlobalConfig

        ''' <summary>Same as CONFIG.SystemConnectionString.</summary>
        Public ReadOnly Property SystemConnectionString As String
            Get
                Return CONFIG.SystemConnectionString
            End Get
        End Property

        ''' <summary>Starts as the operating-system user; the program may set it from its USER argument.</summary>
        Public gUsuario As New CLS_UsuarioSesion With {.Login = Environment.UserName, .Iniciales = Environment.UserName}
    End Module

End Namespace

Namespace LORVAVEX.PROCNASA.BusinessLayer

    ''' <summary>Connection strings of one project (returned by Chk_Net CLS_Project.GetConnectionStringsObject).</summary>
    Public Class CLS_Config99
        Public Property SystemConnectionString As String
    End Class

End Namespace

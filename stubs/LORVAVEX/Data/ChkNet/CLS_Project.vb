' Stand-in for LORVAVEX.MINETRA.CoreFoundation.Chk_Net / CHK_NET (CLS_Project, CLS_ProjectInfo) of the maker's framework
' (not available here): the list of projects (each a database on this machine) read from a file a setting names.
Imports System.Configuration
Imports System.IO
Imports System.Xml.Linq

Namespace LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects

    ''' <summary>One project: where its eBook database is.</summary>
    Public Class CLS_ProjectInfo
        Public Property Id As Integer
        Public Property Name As String = ""
        Public Property EbookServer As String = ""
        Public Property EbookUser As String = ""
        Public Property EbookPassword As String = ""
        Public Property EbookDatabase As String = ""
    End Class

End Namespace

Namespace LORVAVEX.MINETRA.CoreFoundation.CHK_NET.BusinessLayer

    ''' <summary>
    ''' Reads the project list: the file named by env var INVENT_PROJECTS, else by app setting ProjectsFile. Plain XML:
    ''' &lt;Projects&gt;&lt;Project Id="2" Name="..." EbookServer="127.0.0.1" EbookUser="..." EbookPassword="..." EbookDatabase="..." /&gt;&lt;/Projects&gt;
    ''' (EbookServer may carry a port as "host:port"). No file, no projects.
    ''' </summary>
    Public Class CLS_Project
        Public Const ProjectsEnvironmentVariable As String = "INVENT_PROJECTS"
        Public Const ProjectsSettingName As String = "ProjectsFile"

        Public Function DeserializeProjects() As List(Of LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo)
            Dim result As New List(Of LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo)
            Dim path As String = Environment.GetEnvironmentVariable(ProjectsEnvironmentVariable)
            If String.IsNullOrEmpty(path) Then path = ConfigurationManager.AppSettings(ProjectsSettingName)
            If String.IsNullOrEmpty(path) OrElse Not File.Exists(path) Then Return result
            For Each p As XElement In XDocument.Load(path).Descendants("Project")
                Dim A = Function(n As String) If(p.Attribute(n) Is Nothing, "", p.Attribute(n).Value)
                Dim id As Integer
                Integer.TryParse(A("Id"), id)
                result.Add(New LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo With {
                    .Id = id, .Name = A("Name"), .EbookServer = A("EbookServer"), .EbookUser = A("EbookUser"),
                    .EbookPassword = A("EbookPassword"), .EbookDatabase = A("EbookDatabase")})
            Next
            Return result
        End Function

        ''' <summary>Connection strings of a project's database.</summary>
        Public Function GetConnectionStringsObject(ByVal Project As LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo) As LORVAVEX.PROCNASA.BusinessLayer.CLS_Config99
            Return New LORVAVEX.PROCNASA.BusinessLayer.CLS_Config99 With {
                .SystemConnectionString = LORVAVEX.PROCNASA.DataAccess.SqlHelper.BuildSQLConnectionString(Project.EbookServer, Project.EbookUser, Project.EbookPassword, Project.EbookDatabase)}
        End Function
    End Class

End Namespace

''' <summary>
''' Start of Invent.exe. The host starts it as INVENT.EXE USER PASS KEY [p1 p2 ...] to run one menu
''' option; with no arguments it opens the main ribbon window.
''' </summary>
Module MainModule
    Public bStart As Boolean = True
    Public bEnableEvents As Boolean = True

    Public Sub Main(ByVal args As String())
        Application.EnableVisualStyles()
        If args.Length >= 3 Then
            LORVAVEX.PROCNASA.GLOBAL.gUsuario.Login = args(0)
            Dim objOption As New Classes.CLS_MenuOption(args(2))
            objOption.ParameterList.AddRange(args.Skip(3))
            objOption.PerformOption()
        Else
            Application.Run(New ComprasNetMainForm)
        End If
    End Sub
End Module

' Stand-in for the maker's menu-option base class (LORVAVEX.MINETRA.WinForms.Common.BaseMenuOptions; not available
' here): only the members the project calls. The host starts a program with USER PASS KEY [p1 p2 ...]: KEY is
' OptionKeys, p1.. go in ParameterList, and PerformOption runs the option.

Namespace LORVAVEX.MINETRA.WinForms.Common

    Public Class BaseMenuOptions

        Public Sub New(ByVal MenuOptionKeys As String)
            OptionKeys = MenuOptionKeys
        End Sub

        ''' <summary>The option's key (e.g. "CHK").</summary>
        Public Property OptionKeys As String

        ''' <summary>The option's parameters, in the order the host passed them.</summary>
        Public Property ParameterList As New List(Of String)

        ''' <summary>The window the option was started from, if any.</summary>
        Public Property ParentForm As Form

        ''' <summary>Runs the option; a program overrides it with its own options.</summary>
        Public Overridable Sub PerformOption()
        End Sub

    End Class

End Namespace

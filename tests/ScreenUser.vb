Imports System.Reflection

''' <summary>
''' Plays the user at the screen while a job runs: answers each message box the code shows (Yes,
''' or the answer set), records its text, and hands any other modal window to OnForm.
''' </summary>
Public Class ScreenUser
    Implements IDisposable

    Public ReadOnly Messages As New List(Of String)
    Public Answer As DialogResult = DialogResult.Yes
    Public OnForm As Action(Of Form)
    Private ReadOnly Seen As New HashSet(Of Form)
    Private WithEvents Clock As New Timer With {.Interval = 100}

    Public Sub New(Optional ByVal handler As Action(Of Form) = Nothing)
        OnForm = handler
        Clock.Start()
    End Sub

    Private Sub Clock_Tick(sender As Object, e As EventArgs) Handles Clock.Tick
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList
            If f.GetType.Name = "MessageBoxForm" Then
                Dim text = f.GetType.GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)
                Messages.Add(CStr(text))
                f.DialogResult = Answer
            ElseIf f.Modal AndAlso OnForm IsNot Nothing AndAlso Seen.Add(f) Then
                OnForm(f)
            End If
        Next
    End Sub

    ''' <summary>Reads a control of a form by its name (designer controls are Friend WithEvents).</summary>
    Public Shared Function Field(Of T)(ByVal owner As Object, ByVal name As String) As T
        Const flags = BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.IgnoreCase
        Dim prop = owner.GetType.GetProperty(name, flags)
        If prop IsNot Nothing Then Return CType(prop.GetValue(owner), T)
        Return CType(owner.GetType.GetField(name, flags).GetValue(owner), T)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Clock.Stop()
        Clock.Dispose()
    End Sub
End Class

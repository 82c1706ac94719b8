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
    Public Failure As Exception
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
                ' Played from the window's own loop once this tick is over: Mono raises no Tick while one
                ' runs, so a message box shown by a click made in OnForm would never be answered.
                f.BeginInvoke(New Action(Sub() Play(f)))
            End If
        Next
    End Sub

    ''' <summary>A failure is kept for the test and the window closed, so the test fails instead of hanging.</summary>
    Private Sub Play(ByVal f As Form)
        Try
            OnForm(f)
        Catch ex As Exception
            Failure = ex
            f.Close()
        End Try
    End Sub

    Public Shared Sub Click(ByVal form As Form, ByVal button As String)
        Field(Of Button)(form, button).PerformClick()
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

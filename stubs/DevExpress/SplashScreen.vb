' Stand-in for DevExpress.XtraSplashScreen and DevExpress.XtraWaitForm (not available here): plain WinForms, only the members this project calls.
Imports DevExpress.XtraEditors

Namespace DevExpress.XtraSplashScreen

    ''' <summary>
    ''' Shows one wait form at a time. The form is shown on the calling thread and painted at once, so it stays on screen
    ''' (without animation) while the caller works, until CloseForm.
    ''' </summary>
    Public Class SplashScreenManager
        Private Shared s_Default As SplashScreenManager
        Private ReadOnly m_Form As Form

        Private Sub New(ByVal form As Form)
            m_Form = form
        End Sub

        ''' <summary>The manager of the open wait form; Nothing when none is open.</summary>
        Public Shared ReadOnly Property [Default] As SplashScreenManager
            Get
                Return s_Default
            End Get
        End Property

        Public Shared Sub ShowForm(ByVal parentForm As Form, ByVal formType As Type, ByVal useFadeIn As Boolean, ByVal useFadeOut As Boolean, ByVal throwExceptionIfAlreadyOpened As Boolean)
            If s_Default IsNot Nothing Then
                If throwExceptionIfAlreadyOpened Then Throw New InvalidOperationException("Splash Form has already been opened.")
                CloseForm()
            End If
            Dim form As Form = DirectCast(Activator.CreateInstance(formType), Form)
            s_Default = New SplashScreenManager(form)
            form.Show()
            Application.DoEvents()
        End Sub

        Public Shared Sub CloseForm()
            If s_Default Is Nothing Then Return
            Dim form As Form = s_Default.m_Form
            s_Default = Nothing
            form.Close()
            form.Dispose()
        End Sub

        Public ReadOnly Property IsSplashFormVisible As Boolean
            Get
                Return Not m_Form.IsDisposed AndAlso m_Form.Visible
            End Get
        End Property

        Public Sub SetWaitFormDescription(ByVal description As String)
            Dim waitForm As XtraWaitForm.WaitForm = TryCast(m_Form, XtraWaitForm.WaitForm)
            If waitForm Is Nothing Then Return
            waitForm.SetDescription(description)
            waitForm.Refresh()
            Application.DoEvents()
        End Sub
    End Class

End Namespace

Namespace DevExpress.XtraWaitForm

    ''' <summary>Small top-most window without buttons in the middle of the screen that shows a caption and a description.</summary>
    Public Class WaitForm
        Inherits XtraForm

        Private ReadOnly m_Text As New Label With {.Dock = DockStyle.Fill, .TextAlign = ContentAlignment.MiddleCenter}
        Private m_Caption As String = "Por favor espere"
        Private m_Description As String = "Cargando ..."

        Public Sub New()
            FormBorderStyle = FormBorderStyle.FixedSingle
            ControlBox = False
            StartPosition = FormStartPosition.CenterScreen
            ShowInTaskbar = False
            TopMost = True
            ClientSize = New Size(260, 70)
            Controls.Add(m_Text)
            ShowText()
        End Sub

        Public Overridable Sub SetCaption(ByVal caption As String)
            m_Caption = caption
            ShowText()
        End Sub

        Public Overridable Sub SetDescription(ByVal description As String)
            m_Description = description
            ShowText()
        End Sub

        Private Sub ShowText()
            m_Text.Text = m_Caption & Environment.NewLine & m_Description
        End Sub
    End Class

End Namespace

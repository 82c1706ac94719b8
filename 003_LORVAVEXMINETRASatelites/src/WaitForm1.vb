''' <summary>
''' The wait form CLS_ChkInvent shows through SplashScreenManager while the module check runs; it
''' shows the caption and the step description it is sent.
''' </summary>
Public Class WaitForm1
    Inherits DevExpress.XtraWaitForm.WaitForm

    Public Sub New()
        MyBase.New()
        Me.Text = "Kardex"
        Me.SetCaption("Por favor espere...")
    End Sub

End Class

''' <summary>
''' Main menu form in which each ribbon button handler passes a fixed option code, such as "CIERRE"
''' or "CHKCOM", to PerformOption. PerformOption builds a Classes.CLS_MenuOption for that code,
''' gives it this form as parent and runs it. The bEnableEvents flag works as a shared busy guard.
''' PerformOption and the load handler clear it while they work and restore it in a Finally block,
''' so clicks that arrive meanwhile are ignored and an exception cannot leave the menu disabled. The
''' wizard button opens its dialog directly rather than going through PerformOption.
''' </summary>
Public Class ComprasNetMainForm
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' The body runs only when bStart and bEnableEvents are both True; each is cleared while it
        ' works and set back in the Finally.
        If bStart Then
            bStart = False
            If bEnableEvents Then
                bEnableEvents = False
                Me.Cursor = Cursors.WaitCursor
                Me.SetProgramMessage("Obteniendo informacion inicial...")
                Me.ProgramMessageBarStaticItem.Caption = Me.Name
                Try
                Finally
                    ' Cleanup sits in Finally so the cursor, the status message and both flags are
                    ' restored even if initialization throws.
                    Me.Cursor = Cursors.Default
                    Me.SetProgramMessage("")
                    bEnableEvents = True
                    bStart = True
                End Try
            End If
        End If
    End Sub


    Private Sub CHKBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs)
        PerformOption(NameOf(CHKBarButtonItem_ItemClick), "CHK")
    End Sub

    Private Sub ReplicateBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs)
        PerformOption(NameOf(ReplicateBarButtonItem_ItemClick), "REPLICATE")
    End Sub

    Private Sub ReCalculoBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs)
        PerformOption(NameOf(ReCalculoBarButtonItem_ItemClick), "RECALCULO")
    End Sub

    Private Sub CierreBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs)
        PerformOption(NameOf(CierreBarButtonItem_ItemClick), "CIERRE")
    End Sub

    Private Sub TransferBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs)
        PerformOption(NameOf(TransferBarButtonItem_ItemClick), "TRASPASO")
    End Sub

    Private Sub OpenBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs)
        PerformOption(NameOf(OpenBarButtonItem_ItemClick), "APERTURA")
    End Sub

    Private Sub AlmacenBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs)
        PerformOption(NameOf(AlmacenBarButtonItem_ItemClick), "ALMACEN")
    End Sub

    Private Sub SendBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs)
        PerformOption(NameOf(SendBarButtonItem_ItemClick), "SENDMAIL")
    End Sub

    ''' <summary>
    ''' Sender is used only as a prefix of the error text, while sOption selects what CLS_MenuOption
    ''' does.
    ''' </summary>
    Private Sub PerformOption(ByVal Sender As String, ByVal sOption As String)
        ' While another option is running the flag is False, so this click is dropped without any
        ' message.
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                Dim OptionCLS As New Classes.CLS_MenuOption(sOption)
                ' The parent form is assigned before PerformOption is called, so the option object
                ' has this form during its run.
                OptionCLS.ParentForm = Me
                OptionCLS.PerformOption()
            Catch ex As Exception
                ' A failure shows text such as "CierreBarButtonItem_ItemClick: <exception
                ' message>", and the menu stays usable afterwards.
                MessageBox.Show(String.Format("{0}: {1}", Sender, ex.Message))
            Finally
                ' The status message is cleared after every option, whether it succeeded or
                ' failed.
                Me.SetProgramMessage("")
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    Private Sub AsistenteBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs)
        ' The dialog is modal and is not guarded by bEnableEvents; Using disposes it once it
        ' closes.
        Using oFrm As New xINC100010
            oFrm.ShowDialog()
        End Using

    End Sub
    Private Sub ParametroUsoBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles ParametroUsoBarButtonItem.ItemClick
        PerformOption(NameOf(ParametroUsoBarButtonItem_ItemClick), "INV01")
    End Sub

    Private Sub CierreDiaBarButtonItem_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles CierreDiaBarButtonItem.ItemClick
        PerformOption(NameOf(CierreDiaBarButtonItem_ItemClick), "CIERRECOM")
    End Sub

    Private Sub AbreDiaBarButtonItem_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles AbreDiaBarButtonItem.ItemClick
        PerformOption(NameOf(AbreDiaBarButtonItem_ItemClick), "ABRECOM")
    End Sub

    Private Sub RCFROMINVBarButtonItem_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles RCFROMINVBarButtonItem.ItemClick
        PerformOption(NameOf(RCFROMINVBarButtonItem_ItemClick), "RCFROMINV")
    End Sub

    Private Sub CHKCOMBarButtonItem_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles CHKCOMBarButtonItem.ItemClick
        PerformOption(NameOf(CHKCOMBarButtonItem_ItemClick), "CHKCOM")
    End Sub

End Class

' Routes a menu option key to the inventory and purchasing actions it names. PerformOption
' normalises the key, selects the matching private routine and hands it the entries of
' ParameterList. Most routines either open a modal form or create a business-layer object and call
' one method on it with a document number. The table checks show a progress window while they run.
' SENDMAIL builds an SMTP message from the stored client configuration. INV01 loads a parameter
' table from an embedded XML resource and shows it in a report form.
Namespace Classes
    ''' <summary>
    ''' The option key given to the constructor is the only input that selects behaviour. Any
    ''' arguments come from the base class's ParameterList, which this class reads but never fills.
    ''' </summary>
    Public Class CLS_MenuOption
        Inherits MINETRA.WinForms.Common.BaseMenuOptions

        Public ExistParam As Boolean = False

        ''' <summary>
        ''' The keys are handed unchanged to the base class, and PerformOption later reads them back
        ''' through OptionKeys.
        ''' </summary>
        Sub New(ByVal MenuOptionKeys As String)
            MyBase.New(MenuOptionKeys)
        End Sub

        'Sobrescribimos la function PerformOption para especificar las opciones que contendra el menú como tal
        Public Overrides Sub PerformOption()
            ' Every failure raised by a chosen routine is caught at the end of this method and
            ' reported, so an exception does not reach the caller.
            Try
                ' Matching ignores case and surrounding blanks: " chk " becomes "CHK" and selects
                ' the inventory table check.
                Select Case Me.OptionKeys.Trim.ToUpper
                    Case "CHK"
                        ExecuteChk_INVENT()
                    Case "REPLICATE"
                        ' ParameterList entries are passed positionally to the typed parameters of
                        ' the routine. A missing or unconvertible entry raises an exception that
                        ' the Catch below reports.
                        ReplicateTable_INVENT(ParameterList(0), ParameterList(1))
                    Case "RECALCULO"
                        RecalculoExistenca()
                    Case "CIERRE"
                        CierreDia()
                    Case "TRASPASO"
                        TraspasoAlmacen(ParameterList(0))
                    Case "ALMACEN"
                        Almacenes()
                    Case "APERTURA"
                        AperturaDia()
                    Case "INVFISICO"
                        GeneraInvFisicoINI()
                    Case "POLIZAAJUSTE"
                        GeneraPolizaAjuste(ParameterList(0))
                    Case "SENDMAIL"
                        ' SENDMAIL needs at least four entries: sender, display name, recipient
                        ' and subject. With exactly four, the body is an empty string; a fifth
                        ' entry becomes the body.
                        SendMail(ParameterList(0), ParameterList(1), ParameterList(2), ParameterList(3), If(ParameterList.Count > 4, ParameterList(4), ""))
                    Case "ASISTENTE"
                        PerformAsistente()
                    Case "ESTATUS"
                        CambiarEstatus()
                    Case "CHKCOM"
                        ExecuteChk_COMPRAS()
                    Case "CIERRECOM"
                        CierreDiaCompras()
                    Case "ABRECOM"
                        AperturaDiaCompras()
                    Case "SURTEREQ"
                        SurteRequisicion(ParameterList(0))
                    Case "AUTORIZAOC"
                        AutorizaOrdenCompra(ParameterList(0))
                    Case "RCFROMINV"
                        GeneraRCFromInvent()
                    Case "INV01"
                        ' The normalised key itself, "INV01", is passed on as the parameter name
                        ' to look up.
                        Me.PerformParametrosInventario(Me.OptionKeys.Trim.ToUpper)
                    Case Else
                        ' Any key not listed above only produces this information box; nothing
                        ' else runs.
                        MessageBox.Show("INVENT.EXE Opción seleccionada no existe.", "", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End Select
            Catch ex As Exception
                ' The message includes the normalised key, so the failing option can be
                ' identified.
                MessageBox.Show(String.Format("PerformOption: {0}: {1}", ex.Message, Me.OptionKeys.Trim.ToUpper))
            End Try
        End Sub

        ''' <summary>
        ''' Returns True only when the user confirms and the verification finishes. Declining the
        ''' prompt, or any exception, leaves result at 0, which gives False.
        ''' </summary>
        Private Function ExecuteChk_INVENT() As Boolean
            Dim objCliente As New Satelites.InventCore.BusinessLayer.CLS_AlmacenBAL
            Dim Progreso As MINETRA.WinForms.xFrmProgress = Nothing
            Dim result As Integer = 0
            Try
                Dim d As DialogResult = MessageBox.Show("Con este proceso verificará la estructura de las tablas que usa el Módulo de Inventarios. El proceso puede tardar un par de minutos. " & _
                "¿Confirma que desea ejecutar el proceso de verificación de tablas?", "Pregunta", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                If d = Windows.Forms.DialogResult.Yes Then
                    Dim objChkInvent As New MINETRA.Satelites.InventCore.BusinessLayer.CLS_ChkInvent
                    objChkInvent.ApplicationPath = Application.StartupPath
                    ' The progress window is bound to the checker's ProgressTable and shown
                    ' without blocking, before the long-running structure check starts.
                    Progreso = New WinForms.xFrmProgress(objChkInvent.ProgressTable)
                    Progreso.Show()
                    objChkInvent.ExecuteAssemblyBookStructure()
                    MessageBox.Show("Proceso de verificación terminado correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    ' CBool(-1) is True and CBool(0) is False, so this assignment alone decides
                    ' the returned value.
                    result = -1
                End If
                Return CBool(result)
            Catch ex As Exception
                MessageBox.Show(String.Format("ExecuteChk_INVENT: {0}", ex.Message))
                Return CBool(result)
            Finally
                ' Runs on success, on decline and on error. Progreso stays Nothing when the user
                ' declines, so the check prevents disposing a form that was never created.
                If Not Progreso Is Nothing Then Progreso.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' Same flow as ExecuteChk_INVENT, but it uses the purchasing checker. Confirmation and
        ''' successful completion give True; anything else gives False.
        ''' </summary>
        Private Function ExecuteChk_COMPRAS() As Boolean
            Dim Progreso As MINETRA.WinForms.xFrmProgress = Nothing
            Dim result As Integer = 0
            Try
                Dim d As DialogResult = MessageBox.Show("Con este proceso verificará la estructura de las tablas que usa el Módulo de Compras. El proceso puede tardar un par de minutos. " & _
                "¿Confirma que desea ejecutar el proceso de verificación de tablas?", "Pregunta", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                If d = Windows.Forms.DialogResult.Yes Then
                    Dim objChkCompras As New MINETRA.Satelites.ComprasCore.BusinessLayer.CLS_ChkCompras
                    objChkCompras.ApplicationPath = Application.StartupPath
                    Progreso = New WinForms.xFrmProgress(objChkCompras.ProgressTable)
                    Progreso.Show()
                    objChkCompras.ExecuteAssemblyBookStructure()
                    MessageBox.Show("Proceso de verificación terminado correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    result = -1
                End If
                Return CBool(result)
            Catch ex As Exception
                MessageBox.Show(String.Format("ExecuteChk_COMPRAS: {0}", ex.Message))
                Return CBool(result)
            Finally
                If Not Progreso Is Nothing Then Progreso.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' Looks up the book by BookId, then replicates document Num_Doc with the business object
        ''' that matches the book's name.
        ''' </summary>
        Private Function ReplicateTable_INVENT(ByVal BookId As Integer, ByVal Num_Doc As Integer)
            Dim objBook As New MINETRA.CoreFoundation.eBOOK.BusinessLayer.CLS_Book
            Dim bookname As String = objBook.GetBook(BookId).Name.ToUpper
            ' Both sides are upper-cased, so book names match regardless of case. A name outside
            ' this list replicates nothing, and no error is raised.
            If bookname = "INV_Departamentos".ToUpper Then
                Dim objDepto As New MINETRA.Satelites.InventCore.BusinessLayer.CLS_DepartamentoBAL
                Call objDepto.ReplicateToInvet(Num_Doc)
            ElseIf bookname = "eSupplier".ToUpper Then
                Dim objSupplier As New MINETRA.Satelites.InventCore.BusinessLayer.CLS_SupplierBAL
                Call objSupplier.ReplicateToInvet(Num_Doc)
            ElseIf bookname = "INV_Grupos".ToUpper Then
                Dim objGrupo As New MINETRA.Satelites.InventCore.BusinessLayer.CLS_GrupoArticuloBAL
                Call objGrupo.ReplicateToInvet(Num_Doc)
            ElseIf bookname = "INV_Marcas".ToUpper Then
                Dim objMarca As New MINETRA.Satelites.InventCore.BusinessLayer.CLS_MarcaArticuloBAL
                Call objMarca.ReplicateToInvet(Num_Doc)
            ElseIf bookname = "INV_UnidadEmpaque".ToUpper Then
                Dim objUnidad As New MINETRA.Satelites.InventCore.BusinessLayer.CLS_UnidadEmpaqueBAL
                Call objUnidad.ReplicateToInvet(Num_Doc)
            ElseIf bookname = "eProduct".ToUpper Then
                Dim objProduct As New MINETRA.Satelites.InventCore.BusinessLayer.CLS_eProductBAL
                Call objProduct.ReplicateToInvet(Num_Doc)
            End If
            ' The result is True whenever no exception occurs, including when no book name
            ' matched.
            Return True
        End Function

        ''' <summary>
        ''' This and the similar routines below open their form modally, so PerformOption does not
        ''' return until the user closes it.
        ''' </summary>
        Private Sub CambiarEstatus()
            Dim frm As New DocumentStatusChangeForm

            frm.WindowState = FormWindowState.Normal
            'Mostramos el formulario
            frm.ShowDialog()
        End Sub

        Private Sub RecalculoExistenca()
            Dim frm As New xINP01001

            frm.WindowState = FormWindowState.Normal
            'Mostramos el formulario
            frm.ShowDialog()
        End Sub

        Private Sub CierreDia()
            Dim frm As New xINP02001

            frm.WindowState = FormWindowState.Normal
            'Mostramos el formulario
            frm.ShowDialog()
        End Sub

        Private Sub CierreDiaCompras()
            Dim frm As New XCOP02001

            frm.WindowState = FormWindowState.Normal
            'Mostramos el formulario
            frm.ShowDialog()
        End Sub

        Private Sub AperturaDia()
            Dim frm As New xINP03001

            frm.WindowState = FormWindowState.Normal
            'Mostramos el formulario
            frm.ShowDialog()
        End Sub

        Private Sub AperturaDiaCompras()
            Dim frm As New XCOP03001

            frm.WindowState = FormWindowState.Normal
            'Mostramos el formulario
            frm.ShowDialog()
        End Sub

        Private Sub SurteRequisicion(ByVal Num_Doc As Integer)
            ' The wait cursor stays visible during the synchronous call and is set back to the
            ' default once the call returns.
            Cursor.Current = Cursors.WaitCursor
            Dim objDocs As New Satelites.ComprasCore.BusinessLayer.CLS_BasicReportBAL
            objDocs.SurteRequisicion(Num_Doc)
            Cursor.Current = Cursors.Default
        End Sub

        Private Sub GeneraRCFromInvent()
            Dim frm As New xINP04001
            frm.ShowDialog()
        End Sub

        Private Sub AutorizaOrdenCompra(ByVal Num_Doc As Integer)
            Cursor.Current = Cursors.WaitCursor
            Dim objDocs As New Satelites.ComprasCore.BusinessLayer.CLS_BasicReportBAL
            objDocs.AutorizaORdenCompra(Num_Doc)
            Cursor.Current = Cursors.Default
        End Sub

        Private Sub TraspasoAlmacen(ByVal Num_Doc As Integer)
            ' No wait cursor is set here, unlike in SurteRequisicion and GeneraPolizaAjuste.
            Dim objDocs As New Satelites.InventCore.BusinessLayer.CLS_BasicReportBAL
            objDocs.GeneraTraspasoAlmacen(Num_Doc)
        End Sub

        Private Sub Almacenes()
            Dim frm As New xINC01001

            frm.WindowState = FormWindowState.Normal
            'Mostramos el formulario
            frm.ShowDialog()
        End Sub

        Private Sub GeneraInvFisicoINI()
            Dim objDocs As New Satelites.InventCore.BusinessLayer.CLS_BasicReportBAL
            objDocs.GeneraInventFisicoINI()
        End Sub

        Private Sub GeneraPolizaAjuste(ByVal Num_Doc As Integer)
            Cursor.Current = Cursors.WaitCursor
            Dim objDocs As New Satelites.InventCore.BusinessLayer.CLS_BasicReportBAL
            objDocs.GeneraPolizaAjuste(Num_Doc)
            Cursor.Current = Cursors.Default
        End Sub

        ''' <summary>
        ''' Sends one HTML message to a single recipient through the SMTP server named in the client
        ''' configuration.
        ''' </summary>
        Private Sub SendMail(ByVal FromStr As String, ByVal NameStr As String, ByVal ToStr As String, ByVal SubjectStr As String, ByVal BodyStr As String)
            Dim objCfg As New MINETRA.CoreFoundation.Estuder.BusinessLayer.CLS_ClientConfiguration
            Dim infoCfg As MINETRA.CoreFoundation.Estuder.EntityObjects.CLS_EstuderConfigurationInfo
            Dim nmailservice As New LORVAVEX.PROCNASA.BusinessLayer.CLS_Email
            Dim nmailinfo As New LORVAVEX.PROCNASA.EntityObjects.CLS_EmailSenderInfo

            ' SMTP server, port, login, password and SSL setting all come from the stored
            ' configuration; only the sender, display name, recipient, subject and body come from
            ' the caller.
            infoCfg = objCfg.GetConfig
            Dim clistreceiver As New System.Collections.Specialized.StringCollection
            ' ToStr is added as a single entry and is not split, so it yields one receiver entry.
            clistreceiver.Add(ToStr)

            nmailinfo.SmtpLogin = infoCfg.SmtpLogin
            nmailinfo.SmtpPassword = infoCfg.SmtpPass
            nmailinfo.SmtpPort = infoCfg.SmtpPort
            nmailinfo.SmtpServer = infoCfg.SmtpServer
            nmailinfo.EnableSSL = infoCfg.SmtpSSL
            nmailinfo.UseHtml = True
            nmailinfo.Sender = FromStr
            nmailinfo.ReceiverList = clistreceiver
            nmailinfo.DisplayName = NameStr
            nmailinfo.Subject = SubjectStr
            nmailinfo.Body = BodyStr
            ' Any exception from sending is caught and discarded, so neither the user nor
            ' PerformOption sees a failure to send.
            Try
                nmailservice.SendEmailMessage(nmailinfo)
            Catch ex As Exception
            End Try
        End Sub

        Private Sub PerformAsistente()
            Dim frmAsistente As New xINC100010

            frmAsistente.ShowDialog()
        End Sub

        ''' <summary>
        ''' Shows the inventory parameter table in a report form. The Using block disposes the form
        ''' after the modal dialog closes.
        ''' </summary>
        Public Sub PerformParametrosInventario(ByVal Param As String)
            Try
                Using frmReporte As New xINC110010
                    ' False is passed for the ByRef Exist argument, so the found or not-found flag
                    ' is not read here. Only the returned table is used.
                    Dim dTable As DataTable = CType(Me.GetParametrosInventarioNet(Param, False), DataTable)
                    frmReporte.SetDataSource(dTable)
                    frmReporte.ShowDialog()
                End Using

            Catch ex As Exception

            End Try
        End Sub

        ''' <summary>
        ''' Returns the first table of the XML parameter file. Exist is set to True when a row's
        ''' trimmed Parameter equals Param (case-sensitive) and that row's Description is not blank.
        ''' When no table can be read, an empty new DataTable is returned.
        ''' </summary>
        Public Function GetParametrosInventarioNet(ByVal Param As String, ByRef Exist As Boolean)
            Dim ds As DataSet
            Dim dTableReturn As New DataTable
            Exist = False
            Dim fileFullName As String = String.Empty
            Try
                ' The file is placed in the process's current directory, which is not necessarily
                ' the application folder used by the table checks.
                fileFullName = String.Format("{0}\{1}", System.Environment.CurrentDirectory, "ParametrosInventarioNet.xml")

                ' Both branches end with a fresh copy of the embedded resource on disk. An
                ' existing file is deleted first, so local edits to it never take effect.
                If Not System.IO.File.Exists(fileFullName) Then
                    Dim file As New System.IO.StreamWriter(fileFullName)
                    file.Write(My.Resources.ParametrosInventarioNet)
                    file.Close()
                Else
                    System.IO.File.Delete(fileFullName)
                    Dim file2 As New System.IO.StreamWriter(fileFullName)
                    file2.Write(My.Resources.ParametrosInventarioNet)
                    file2.Close()
                End If

                ds = New DataSet
                ' ReadXml builds one DataTable for each repeating element in the file. Only
                ' Tables(0) is used below.
                ds.ReadXml(fileFullName)

                If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then
                    dTableReturn = ds.Tables(0)
                    For Each dr As DataRow In dTableReturn.Rows
                        ' The scan stops at the first match. For example, with Param "INV01", a
                        ' row whose Parameter is "INV01 " and whose Description is "Stock" sets
                        ' Exist. A row with the same Parameter but a blank Description does not
                        ' set it.
                        If Param.Equals(dr("Parameter").ToString.Trim) AndAlso Not String.IsNullOrEmpty(dr("Description").ToString.Trim) Then
                            Exist = True
                            Exit For
                        End If
                    Next
                    ' An empty first table falls through to the final Return, which hands back
                    ' that same empty table.
                    If dTableReturn.Rows.Count <= 0 Then
                        'No existe parametro interno

                    Else
                        Return dTableReturn
                    End If
                Else
                    ' This exception is caught just below, so the caller simply receives the empty
                    ' DataTable created at the start.
                    Throw New Exception("El archivo ParametrosInventarioNet.xml no tiene registros.")
                End If
            Catch ex As Exception
                'No existe parametro interno

            End Try
            ' Reached when the table had no rows or after a caught exception. Callers therefore
            ' always get a DataTable, never Nothing.
            Return dTableReturn
        End Function
    End Class
End Namespace

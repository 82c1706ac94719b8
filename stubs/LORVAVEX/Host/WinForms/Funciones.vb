' Stand-in for the maker's pick-list help (LORVAVEX.MINETRA.WinForms.eBook.Funciones.ayudaF4x_; not available here):
' plain WinForms, only the member the project calls.

Namespace LORVAVEX.MINETRA.WinForms.eBook

    Public Class Funciones

        ''' <summary>
        ''' Shows the table's rows (the named columns with their headers; a column name left empty is not shown) and
        ''' returns the row the user picks (double-click, Enter or Aceptar), or Nothing when the list is closed without
        ''' a pick. A non-empty Filtro is a DataView row filter.
        ''' </summary>
        Public Shared Function ayudaF4x_(ByVal Datos As DataTable, ByVal Filtro As String, ByVal Titulo As String,
                                         ByVal Campo1 As String, ByVal Encabezado1 As String,
                                         ByVal Campo2 As String, ByVal Encabezado2 As String,
                                         ByVal Campo3 As String, ByVal Encabezado3 As String,
                                         ByVal Campo4 As String, ByVal Encabezado4 As String) As DataRow
            If Datos Is Nothing Then Return Nothing
            Dim view As New DataView(Datos)
            If Not String.IsNullOrEmpty(Filtro) Then view.RowFilter = Filtro

            Using frm As New Form With {.Text = Titulo, .StartPosition = FormStartPosition.CenterParent, .Size = New Size(520, 400),
                                        .MinimizeBox = False, .MaximizeBox = False, .ShowInTaskbar = False}
                Dim grid As New DataGridView With {
                    .Dock = DockStyle.Fill, .ReadOnly = True, .AllowUserToAddRows = False, .AllowUserToDeleteRows = False,
                    .AutoGenerateColumns = False, .SelectionMode = DataGridViewSelectionMode.FullRowSelect, .MultiSelect = False,
                    .RowHeadersVisible = False, .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill}
                Dim campos() As String = {Campo1, Campo2, Campo3, Campo4}
                Dim encabezados() As String = {Encabezado1, Encabezado2, Encabezado3, Encabezado4}
                For i As Integer = 0 To campos.Length - 1
                    If Not String.IsNullOrEmpty(campos(i)) AndAlso Datos.Columns.Contains(campos(i)) Then
                        grid.Columns.Add(New DataGridViewTextBoxColumn With {.DataPropertyName = campos(i), .HeaderText = encabezados(i)})
                    End If
                Next
                grid.DataSource = view

                Dim buttons As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .FlowDirection = FlowDirection.RightToLeft, .Height = 36}
                Dim cancelar As New Button With {.Text = "Cancelar", .DialogResult = DialogResult.Cancel}
                Dim aceptar As New Button With {.Text = "Aceptar", .DialogResult = DialogResult.OK}
                buttons.Controls.Add(cancelar)
                buttons.Controls.Add(aceptar)
                frm.Controls.Add(grid)
                frm.Controls.Add(buttons)
                frm.AcceptButton = aceptar
                frm.CancelButton = cancelar
                AddHandler grid.CellDoubleClick, Sub(s, e)
                                                     If e.RowIndex >= 0 Then frm.DialogResult = DialogResult.OK
                                                 End Sub

                If frm.ShowDialog() <> DialogResult.OK OrElse grid.CurrentRow Is Nothing Then Return Nothing
                Return CType(grid.CurrentRow.DataBoundItem, DataRowView).Row
            End Using
        End Function

    End Class

End Namespace

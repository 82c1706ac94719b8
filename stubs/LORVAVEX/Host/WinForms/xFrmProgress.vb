' Stand-in for the maker's progress window (LORVAVEX.MINETRA.WinForms.xFrmProgress; not available here): plain WinForms,
' only the members the project calls. Shows the rows of the table the checker fills while it runs.

Namespace LORVAVEX.MINETRA.WinForms

    ''' <summary>Lists the progress table's rows; each new or changed row is painted at once (the check runs on this thread).</summary>
    Public Class xFrmProgress
        Inherits Form

        Private ReadOnly m_Table As DataTable
        Private ReadOnly m_Grid As New DataGridView With {
            .Dock = DockStyle.Fill, .ReadOnly = True, .AllowUserToAddRows = False, .AllowUserToDeleteRows = False,
            .RowHeadersVisible = False, .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill}

        Public Sub New(ByVal ProgressTable As DataTable)
            Text = "Verificando estructuras..."
            StartPosition = FormStartPosition.CenterScreen
            Size = New Size(520, 360)
            ShowInTaskbar = False
            Controls.Add(m_Grid)
            m_Table = ProgressTable
            If m_Table IsNot Nothing Then
                m_Grid.DataSource = m_Table
                AddHandler m_Table.RowChanged, AddressOf Table_RowChanged
            End If
        End Sub

        Private Sub Table_RowChanged(ByVal sender As Object, ByVal e As DataRowChangeEventArgs)
            If IsDisposed OrElse Not Visible Then Return
            Refresh()
        End Sub

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing AndAlso m_Table IsNot Nothing Then RemoveHandler m_Table.RowChanged, AddressOf Table_RowChanged
            MyBase.Dispose(disposing)
        End Sub

    End Class

End Namespace

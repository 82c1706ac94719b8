Imports LORVAVEX.MINETRA.Satelites.InventCore.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.InventCore.EntityObjects

''' <summary>
''' Ventana de almacenes (INV_Almacenes): lista los almacenes; con doble clic se edita uno, con
''' Nuevo se captura otro, y Guardar lo graba.
''' </summary>
Public Class xINC01001
    ''' <summary>
    ''' One instance serves the load, the double-click lookup and the save, so all three go through
    ''' the same business object.
    ''' </summary>
    Dim balAlmacen As New CLS_AlmacenBAL
    ' Folio del almacén que se edita; 0 es un almacén nuevo.
    Dim IdAlmacen As Integer = 0

    Private Sub xINC01001_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        CargarAlmacenes()
    End Sub

    Private Sub CargarAlmacenes()
        ' Reassigning DataSource replaces the whole grid; it runs again after each save so a new
        ' or changed almacén shows up at once.
        grdAlmacenes.DataSource = balAlmacen.GetEntity()
    End Sub

    Private Sub grdAlmacenes_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles grdAlmacenes.CellDoubleClick
        ' RowIndex is -1 when the column header is double-clicked; without this check Rows(-1)
        ' would be read.
        If e.RowIndex >= 0 Then
            ' The num_doc cell of the clicked row is the folio to fetch; copying almacen.Id into
            ' IdAlmacen makes the next Guardar update this record instead of adding one.
            Dim almacen As CLS_AlmacenInfo = balAlmacen.GetEntityObject(CInt(grdAlmacenes.Rows(e.RowIndex).Cells("num_doc").Value))
            IdAlmacen = almacen.Id
            txtDescripcion.Text = almacen.Descripcion
            txtProyecto.Text = almacen.ProyectoID
            txtEntradaTraspaso.Text = almacen.EntradaTraspaso
        End If
    End Sub

    Private Sub btnNuevo_Click(sender As Object, e As EventArgs) Handles btnNuevo.Click
        ' Putting IdAlmacen back to 0 is what makes the next Guardar create a new almacén.
        IdAlmacen = 0
        txtDescripcion.Text = ""
        txtProyecto.Text = ""
        txtEntradaTraspaso.Text = ""
    End Sub

    Private Sub btnGuardar_Click(sender As Object, e As EventArgs) Handles btnGuardar.Click
        Try
            If txtDescripcion.Text.Trim = "" Then
                MessageBox.Show("Capture la descripción del almacén.", "Almacenes", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            Dim almacen As New CLS_AlmacenInfo
            almacen.Id = IdAlmacen
            almacen.Descripcion = txtDescripcion.Text.Trim
            almacen.ProyectoID = txtProyecto.Text
            ' Val reads only the leading number and gives 0 for empty or non-numeric text, e.g.
            ' "12abc" becomes 12 and "" becomes 0.
            almacen.EntradaTraspaso = Val(txtEntradaTraspaso.Text)
            balAlmacen.Save(almacen)
            ' Reuses the Nuevo handler to clear the fields and reset IdAlmacen to 0 after saving.
            btnNuevo_Click(sender, e)
            CargarAlmacenes()
        Catch ex As Exception
            ' A failed save leaves the fields as typed, so the user can correct them and press
            ' Guardar again.
            MessageBox.Show("xINC01001.Guardar: " & ex.Message)
        End Try
    End Sub

End Class

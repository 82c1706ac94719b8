''' <summary>
''' Muestra la tabla de parámetros del inventario (ParametrosInventarioNet) que le pasa la opción INV01.
''' </summary>
Public Class xINC110010

    Public Sub SetDataSource(ByVal dTable As DataTable)
        grdParametros.DataSource = dTable
    End Sub

End Class

Imports LORVAVEX.MINETRA.Satelites.Compras
Imports LORVAVEX.MINETRA.Satelites.InventCore.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.InventCore.EntityObjects
Imports Product = LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_ProductInfo

''' <summary>
''' The main ribbon window and the option forms, driven through their
''' own controls as a user does, then the database read back.
''' </summary>
<Collection("Module")>
Public Class FormJobsTests
    Implements IDisposable
    ''' <summary>
    ''' Kept from the collection fixture, which builds the database once before the first test.
    ''' </summary>
    Private ReadOnly Db As ModuleDatabase
    Private Const SystemDate = "SELECT fhaSistema FROM INV_Config_GeneralENC WHERE num_doc = 1"
    ''' <summary>
    ''' xUnit builds a new instance for each test, so this reads the date as each test starts, and
    ''' Dispose puts it back when the test ends.
    ''' </summary>
    Private ReadOnly OriginalDate As Object = ModuleDatabase.Scalar(SystemDate)

    Public Sub New(ByVal db As ModuleDatabase)
        Me.Db = db
    End Sub

    ''' <summary>The other jobs date their documents by the system date: it goes back as it was.</summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        SetSystemDate(OriginalDate)
    End Sub

    Private Shared Sub SetSystemDate(ByVal day As Object)
        ' Table runs any statement; an UPDATE just yields an empty table.
        ModuleDatabase.Table("UPDATE INV_Config_GeneralENC SET fhaSistema = @p0 WHERE num_doc = 1", day)
    End Sub

    ''' <summary>
    ''' Clicks five ribbon items of the main form and records, in order, the type name of each
    ''' window they open, closing every window at once. The answer No is given to any question the
    ''' options ask.
    ''' </summary>
    <Fact>
    Public Sub MainFormRibbonButtonsRunTheirOptions()
        Dim opened As New List(Of String)
        Using main As New ComprasNetMainForm, user As New ScreenUser(Sub(f)
                                                                          opened.Add(f.GetType.Name)
                                                                          f.Close()
                                                                      End Sub)
            user.Answer = DialogResult.No
            main.Show()
            Dim items As New Dictionary(Of String, ToolStripItem)
            ' Recursive walk over every control, so tool strips nested in containers are found
            ' too. Items are keyed by caption, and a later item with the same caption replaces an
            ' earlier one.
            Dim walk As Action(Of Control) = Sub(c)
                                                 If TypeOf c Is ToolStrip Then
                                                     For Each i As ToolStripItem In CType(c, ToolStrip).Items
                                                         items(i.Text) = i
                                                     Next
                                                 End If
                                                 For Each child As Control In c.Controls
                                                     walk(child)
                                                 Next
                                             End Sub
            walk(main)
            ' Five clicks, but four window names are expected, so at least one of these options
            ' opens no window; the "Módulo de Compras" message is checked separately.
            For Each caption In {"CHK Compras [CHKCOM]", "Parámetros en uso [INV01]", "Cierre día [CIERRECOM]", "Abre día [ABRECOM]", "Solicitud de Merc. a Depto. Compras [RFCROMINV]"}
                items(caption).PerformClick()
            Next
            main.Close()
            Assert.Contains(user.Messages, Function(m) m.Contains("Módulo de Compras"))
        End Using
        ' The names must follow the click order.
        Assert.Equal({"xINC110010", "XCOP02001", "XCOP03001", "xINP04001"}, opened)
    End Sub

    <Fact>
    Public Sub Inv01ShowsTheParameterTable()
        Dim parameters As New List(Of String)
        ModuleDatabase.RunOption("INV01", Sub(f)
                                              For Each row As DataGridViewRow In ScreenUser.Field(Of DataGridView)(f, "grdParametros").Rows
                                                  parameters.Add(CStr(row.Cells("Parameter").Value))
                                              Next
                                              f.Close()
                                          End Sub)
        Assert.Contains("INV01", parameters)
        Assert.Contains("CIERRE", parameters)
    End Sub

    <Fact>
    Public Sub CierreShowsTheSystemDateAndClosesThatDay()
        ' The system date is set to 3/31/2025; after CIERRE it must be 4/1/2025, one day on.
        SetSystemDate(#3/31/2025#)
        ' A product with minimum 5 and no stock, which the close must report in a notice.
        Call New CLS_eProductBAL().Save(New Product With {.Code = "T1-M", .Description = "Rondana", .MinQuantity = 5}, ModuleDatabase.Connection)
        Dim shown As Date
        Dim messages = ModuleDatabase.RunOption("CIERRE", Sub(f)
                                                              ' DateEdit1 must show the system date before
                                                              ' SimpleButton1 runs the close.
                                                              shown = ScreenUser.Field(Of DevExpress.XtraEditors.DateEdit)(f, "DateEdit1").DateTime
                                                              ScreenUser.Click(f, "SimpleButton1")
                                                          End Sub)
        Assert.Equal(#3/31/2025#, shown.Date)
        Assert.Contains("Proceso Terminado.", messages)
        Assert.Equal(#4/1/2025#, CDate(ModuleDatabase.Scalar(SystemDate)))
        ' Two notices are expected: one ending with the new date written day first as 1/4/2025,
        ' and one for T1-M reporting stock 0.00 against a minimum of 5.00.
        Assert.Equal(2L, ModuleDatabase.Scalar("SELECT COUNT(*) FROM eAvisoENC WHERE Mensaje LIKE '%: 1/4/2025' OR Mensaje LIKE '%T1-M Rondana tiene existencia 0.00 y su minimo es 5.00.'"))
        ' Removed so the product does not stay in eProductENC for later tests.
        ModuleDatabase.Table("DELETE FROM eProductENC WHERE Clave = 'T1-M'")
    End Sub

    ''' <summary>
    ''' APERTURA makes the date picked in DateEdit1, here 7/15/2025, the new system date, whatever
    ''' the old 3/31/2025 was.
    ''' </summary>
    <Fact>
    Public Sub AperturaOpensThePickedDay()
        SetSystemDate(#3/31/2025#)
        Dim messages = ModuleDatabase.RunOption("APERTURA", Sub(f)
                                                                ScreenUser.Field(Of DevExpress.XtraEditors.DateEdit)(f, "DateEdit1").DateTime = #7/15/2025#
                                                                ScreenUser.Click(f, "SimpleButton1")
                                                            End Sub)
        Assert.Contains("Proceso Terminado.", messages)
        Assert.Equal(#7/15/2025#, CDate(ModuleDatabase.Scalar(SystemDate)))
    End Sub

    ''' <summary>
    ''' Two products moved by documents of May 2029 (one of them cancelled, one of a type that moves no
    ''' stock) and of June: the recalculation for May counts May's live stock documents only (the
    ''' triggers had counted June's too) and the preview lists the product left negative.
    ''' </summary>
    <Fact>
    Public Sub RecalculoRecountsStockUpToThePickedMonthAndPreviewsNegatives()
        Dim products As New CLS_eProductBAL
        products.Save(New Product With {.Code = "T1-A", .Description = "Tornillo"}, ModuleDatabase.Connection)
        products.Save(New Product With {.Code = "T1-B", .Description = "Tuerca"}, ModuleDatabase.Connection)
        Dim docs As New CLS_DocumentoGeneralBAL
        ' T1-A: +10 from type 1 on May 10, −3 from type 2 on May 20, giving 7; at price 5 that is
        ' 35. T1-B: 2 − 6 = −4; at price 3 that is −12. The cancelled type 1, the type 7 and the
        ' June document are all left out of May.
        For Each d In {New With {.Tipo = 1, .Fecha = #5/10/2029#, .Estatus = "N", .A = 10, .B = 2},
                       New With {.Tipo = 2, .Fecha = #5/20/2029#, .Estatus = "N", .A = 3, .B = 6},
                       New With {.Tipo = 1, .Fecha = #5/21/2029#, .Estatus = "C", .A = 40, .B = 40},
                       New With {.Tipo = 7, .Fecha = #5/22/2029#, .Estatus = "N", .A = 50, .B = 50},
                       New With {.Tipo = 1, .Fecha = #6/5/2029#, .Estatus = "N", .A = 100, .B = 0}}
            Dim doc As New CLS_DocumentoGeneralInfo With {.TipodeDocumento = d.Tipo, .FechaDocumento = d.Fecha, .Estatus = d.Estatus}
            doc.Detalle.Add(New CLS_DocumentoGeneralDETInfo With {.Codigo = "T1-A", .Cantidad = d.A, .PrecioUnitario = 5})
            doc.Detalle.Add(New CLS_DocumentoGeneralDETInfo With {.Codigo = "T1-B", .Cantidad = d.B, .PrecioUnitario = 3})
            docs.Save(doc)
        Next
        Dim negatives As New List(Of String)
        ' RECALCULO first opens xINP01001, which takes the month end, then a second window listing
        ' the products left negative; the callback tells the two apart by type.
        ModuleDatabase.RunOption("RECALCULO", Sub(f)
                                                  If TypeOf f Is xINP01001 Then
                                                      ScreenUser.Field(Of DevExpress.XtraEditors.DateEdit)(f, "DateEdit1").DateTime = #5/31/2029#
                                                      ScreenUser.Click(f, "Button1")
                                                  Else
                                                      ' The negative list is read from the DataTable bound
                                                      ' to the form's single grid, column CLAVE.
                                                      For Each row As DataRow In CType(f.Controls.OfType(Of DataGridView).Single.DataSource, DataTable).Rows
                                                          negatives.Add(CStr(row("CLAVE")))
                                                      Next
                                                      f.Close()
                                                  End If
                                              End Sub)
        Const stock = "SELECT CONCAT(CAST(Exis_TeorU AS DECIMAL(18,2)), ' ', CAST(Exis_TeorC AS DECIMAL(18,2))) FROM eProductENC WHERE Clave = @p0"
        Assert.Equal("7.00 35.00", ModuleDatabase.Scalar(stock, "T1-A"))
        Assert.Equal("-4.00 -12.00", ModuleDatabase.Scalar(stock, "T1-B"))
        Assert.Contains("T1-B", negatives)
        Assert.DoesNotContain("T1-A", negatives)
        ' Removes the T1 products and all 2029 documents, so later recalculations start without
        ' them.
        ModuleDatabase.Table("DELETE FROM eProductENC WHERE Clave LIKE 'T1-%'; DELETE h, d FROM INV_DocumentoGeneralENC h " &
                             "JOIN INV_DocumentoGeneralDET d ON d.CVE_ENC = h.CVE_ENC WHERE YEAR(h.FechaDocumento) = 2029")
    End Sub

    <Fact>
    Public Sub AlmacenSavesNewWarehousesAndEditsTheDoubleClickedOne()
        ' A new project T1P; its number is typed into txtProyecto for both warehouses.
        Dim project = New LORVAVEX.MINETRA.Satelites.InventCore.DataLayer.CLS_ProyectosDAL().Insert(New CLS_ProyectosInfo With {.Clave = "T1P", .Descripcion = "Obra T1"})
        Dim listed As New List(Of String), edited = ""
        ModuleDatabase.RunOption("ALMACEN", Sub(f)
                                                      Dim grid = ScreenUser.Field(Of DataGridView)(f, "grdAlmacenes")
                                                      For Each name In {"T1 Norte", "T1 Sur"}
                                                          ScreenUser.Field(Of TextBox)(f, "txtDescripcion").Text = name
                                                          ScreenUser.Field(Of TextBox)(f, "txtProyecto").Text = project.ToString
                                                          ScreenUser.Click(f, "btnGuardar")
                                                      Next
                                                      ' Row index of T1 Norte in the grid after both
                                                      ' saves.
                                                      Dim norte = grid.Rows.Cast(Of DataGridViewRow).First(Function(r) CStr(r.Cells("Descripcion").Value) = "T1 Norte").Index
                                                      ' OnCellDoubleClick is protected, so it is called
                                                      ' through reflection with column 0 of that row,
                                                      ' raising CellDoubleClick as a user double-click
                                                      ' would.
                                                      grid.GetType.GetMethod("OnCellDoubleClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).
                                                          Invoke(grid, {New DataGridViewCellEventArgs(0, norte)})
                                                      ' The double-click must load the row into the
                                                      ' fields, so txtProyecto shows the project number
                                                      ' again.
                                                      edited = ScreenUser.Field(Of TextBox)(f, "txtProyecto").Text
                                                      ScreenUser.Field(Of TextBox)(f, "txtDescripcion").Text = "T1 Centro"
                                                      ScreenUser.Click(f, "btnGuardar")
                                                      ' The ProyectoId column shows the project's Clave,
                                                      ' which gives strings such as "T1 Centro T1P".
                                                      listed.AddRange(grid.Rows.Cast(Of DataGridViewRow).Select(Function(r) String.Format("{0} {1}", r.Cells("Descripcion").Value, r.Cells("ProyectoId").Value)))
                                                      f.Close()
                                                  End Sub)
        Assert.Equal(project.ToString, edited)
        ' T1 Norte is gone and T1 Centro is listed, so saving after the double-click edits that
        ' warehouse instead of adding a third.
        Assert.Equal({"T1 Centro T1P", "T1 Sur T1P"}, listed.Where(Function(r) r.StartsWith("T1 ")).OrderBy(Function(r) r))
        Assert.Equal(2, CInt(ModuleDatabase.Scalar("SELECT COUNT(*) FROM INV_AlmacenesENC WHERE num_doc > 0 AND Descripcion LIKE 'T1 %' AND ProyectoID = @p0", project)))
        ' CHK reloads INV_Proyectos from the project list, so these warehouses would point at another project.
        ModuleDatabase.Table("DELETE FROM INV_AlmacenesENC WHERE Descripcion LIKE 'T1 %'")
    End Sub

    <Fact>
    Public Sub AlmacenWithoutDescriptionIsNotSaved()
        Dim before = ModuleDatabase.Scalar("SELECT COUNT(*) FROM INV_AlmacenesENC")
        Dim messages = ModuleDatabase.RunOption("ALMACEN", Sub(f)
                                                               ' A project number is given but no description, so
                                                               ' the save must stop with a message.
                                                               ScreenUser.Field(Of TextBox)(f, "txtProyecto").Text = "3"
                                                               ScreenUser.Click(f, "btnGuardar")
                                                               f.Close()
                                                           End Sub)
        Assert.Contains("Capture la descripción del almacén.", messages)
        Assert.Equal(before, ModuleDatabase.Scalar("SELECT COUNT(*) FROM INV_AlmacenesENC"))
    End Sub

    <Fact>
    Public Sub AsistenteSavesTheEditedConfiguration()
        SetSystemDate(#3/31/2025#)
        Dim shown As Date
        Dim messages = ModuleDatabase.RunOption("ASISTENTE", Sub(f)
                                                                 ' The configuration is edited through a
                                                                 ' PropertyGrid; its selected object is changed
                                                                 ' directly, as editing a cell would change it.
                                                                 Dim config = CType(ScreenUser.Field(Of PropertyGrid)(f, "pgrConfiguracion").SelectedObject, CLS_ConfigGeneralInfo)
                                                                 shown = config.fhaSistema
                                                                 config.NomEmpresa = "T1 Empresa"
                                                                 ScreenUser.Click(f, "btnGuardar")
                                                             End Sub)
        Assert.Equal(#3/31/2025#, shown.Date)
        Assert.Contains("Configuración guardada.", messages)
        ' Single requires exactly one configuration row with num_doc above 0 after the save.
        Dim row = ModuleDatabase.Table("SELECT NomEmpresa, ID_ST, fhaSistema FROM INV_Config_GeneralENC WHERE num_doc > 0").Rows.Cast(Of DataRow).Single
        ' The company name is restored before the assertions, so a failing check does not leave
        ' "T1 Empresa" behind.
        ModuleDatabase.Table("UPDATE INV_Config_GeneralENC SET NomEmpresa = 'Almacen General' WHERE num_doc = 1")
        Assert.Equal("T1 Empresa", row("NomEmpresa"))
        Assert.Equal("12", row("ID_ST"))
        ' The system date set at the start must survive the save unchanged.
        Assert.Equal(#3/31/2025#, CDate(row("fhaSistema")).Date)
    End Sub
End Class

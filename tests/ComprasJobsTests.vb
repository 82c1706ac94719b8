Imports MySqlConnector
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer
Imports LORVAVEX.PROCNASA.DataAccess
Imports Com = LORVAVEX.MINETRA.Satelites.ComprasCore
Imports Inv = LORVAVEX.MINETRA.Satelites.InventCore
Imports Linea = LORVAVEX.MINETRA.Satelites.ComprasCore.EntityObjects.CLS_DocumentoGeneralDETInfo

''' <summary>
''' The purchases day (CIERRECOM, ABRECOM), the stock-replenishment requisition (RCFROMINV),
''' the status change of inventory documents (ESTATUS), filling a warehouse requisition (SURTEREQ) and authorizing a
''' purchase requisition (AUTORIZAOC), with the rules they rest on.
''' </summary>
<Collection("Module")>
Public Class ComprasJobsTests

    ''' <summary>
    ''' The fixture parameter is not used; every helper reaches the database through
    ''' ModuleDatabase's shared members.
    ''' </summary>
    Public Sub New(ByVal db As ModuleDatabase)
    End Sub

    Private Shared Function FechaCompras() As Date
        ' The purchases system date, kept in configuration row num_doc 1. CIERRECOM moves it
        ' forward, ABRECOM sets it, and DocCompras dates new documents with it.
        Return CDate(ModuleDatabase.Scalar("SELECT fhaSistema FROM COM_Config_GeneralENC WHERE num_doc = 1"))
    End Function

    ''' <summary>
    ''' Runs an option with the user at its window: Usuario plays on it, then it is closed. Any other window (a report
    ''' preview) has its rows kept in Vista and is closed.
    ''' </summary>
    Private Shared Function Run(ByVal key As String, ByVal Usuario As Action(Of Form), Optional ByVal Vista As DataTable = Nothing) As List(Of String)
        ' The first form RunOption hands to the callback is taken as the option's own window and
        ' given to Usuario. Any later form, such as a report preview, is only read and closed.
        Dim ventana As Form = Nothing
        Return ModuleDatabase.RunOption(key, Sub(f)
                                                     If ventana Is Nothing Then
                                                         ventana = f
                                                         Usuario(f)
                                                         f.Close()
                                                     Else
                                                         ' Only the preview's first DataGridView is read, and
                                                         ' its DataSource must be a DataTable. Merging into
                                                         ' an empty Vista also copies the preview's columns,
                                                         ' so callers can pass a new DataTable.
                                                         Dim grid = f.Controls.OfType(Of DataGridView).FirstOrDefault
                                                         If grid IsNot Nothing AndAlso Vista IsNot Nothing Then Vista.Merge(CType(grid.DataSource, DataTable))
                                                         f.Close()
                                                     End If
                                                 End Sub)
    End Function

    ''' <summary>A catalogue article (eProduct) in group Grupo.</summary>
    Private Shared Function Articulo(ByVal Clave As String, ByVal Grupo As String, ByVal Existencia As Double, ByVal Minimo As Double,
                                     ByVal Maximo As Double, Optional ByVal Costo As Double = 0) As Integer
        ' Existencia and Costo become the article's Exis_TeorU and Exis_TeorC, and Minimo and
        ' Maximo its limits. Impuesto is always 16, the rate the tax assertions below expect.
        ' Grupo (Agrupacion1) is how the options select these test articles.
        Return Functions.InsertinBook("eProduct", New List(Of CLS_FieldValues) From {
            New CLS_FieldValues("Clave", Clave), New CLS_FieldValues("Descripcion", "Articulo " & Clave),
            New CLS_FieldValues("Agrupacion1", Grupo), New CLS_FieldValues("Medida", "PZA"), New CLS_FieldValues("Impuesto", 16),
            New CLS_FieldValues("Exis_TeorU", Existencia), New CLS_FieldValues("Exis_TeorC", Costo),
            New CLS_FieldValues("CantidadMinima", Minimo), New CLS_FieldValues("CantidadMaxima", Maximo)}, Nothing, ModuleDatabase.Connection)
    End Function

    Private Shared Function Proveedor(ByVal RFC As String) As Integer
        ' The RFC is also the supplier's Clave. The AUTORIZAOC tests match orders on
        ' ClaveProveedor by that value and put the returned folio in each line's FolioProveedor.
        Return New Inv.BusinessLayer.CLS_SupplierBAL().Save(New Inv.EntityObjects.CLS_SupplierInfo With {
            .RFC = RFC, .Clave = RFC, .RazonSocial = "Proveedor " & RFC, .DiasCredito = "0"})
    End Function

    ''' <summary>A purchase document saved through ComprasCore's own business class.</summary>
    Private Shared Function DocCompras(ByVal Tipo As Double, ByVal Estatus As String, ParamArray Lineas As Linea()) As Integer
        ' Each document gets department D1 and today's purchases date. The SURTEREQ exit is
        ' expected to carry D1 as well.
        Dim doc As New Com.EntityObjects.CLS_DocumentoGeneralInfo With {
            .TipodeDocumento = Tipo, .Estatus = Estatus, .ClaveDepartamen = "D1", .NombreDepartame = "Mantenimiento",
            .FechaDocumento = FechaCompras(), .FechaEntrega = FechaCompras(), .Observaciones1 = "prueba"}
        doc.Detalle.AddRange(Lineas)
        Return New Com.BusinessLayer.CLS_DocumentoGeneralBAL().Save(doc)
    End Function

    Private Shared Function EstatusCompras(ByVal Num_Doc As Integer) As Object
        Return ModuleDatabase.Scalar("SELECT Estatus FROM COM_DocumentoGeneralENC WHERE num_doc = @p0", Num_Doc)
    End Function

    Private Shared Function Filas(ByVal sql As String, ParamArray values As Object()) As String
        ' Values are joined with "," and rows with ";". Decimals print with at most two decimals,
        ' so 139.20 gives "139.2" and 10.00 gives "10". A NULL prints as an empty string, as in
        ' ",T3AU3,2".
        Return String.Join(";", ModuleDatabase.Table(sql, values).Rows.Cast(Of DataRow).Select(
                           Function(r) String.Join(",", r.ItemArray.Select(Function(v) If(TypeOf v Is Decimal, CDec(v).ToString("0.##"), v.ToString)))))
    End Function

    ' ---- CIERRECOM ----
    <Fact>
    Public Sub CierreComClosesTheDayShownAndWarnsOfArticlesAtMinimum()
        ' T3CIE1 has 2 in stock, below its minimum of 5. T3CIE2 has 9, above it. Only T3CIE1 is
        ' then required in a purchase notice.
        Articulo("T3CIE1", "T3CIE", 2, 5, 20)
        Articulo("T3CIE2", "T3CIE", 9, 5, 20)
        Dim antes = FechaCompras()
        Dim mostrada As Date
        Dim msgs = Run("CIERRECOM", Sub(f)
                                        ' The date is read before clicking, to check the window
                                        ' offers the current purchases date for closing.
                                        mostrada = ScreenUser.Field(Of DateTimePicker)(f, "DateEdit1").Value
                                        ScreenUser.Click(f, "SimpleButton1")
                                    End Sub)
        Assert.Equal(antes, mostrada)
        Assert.Contains("Proceso Terminado.", msgs)
        ' Closing the day moves the purchases date to the next calendar day.
        Assert.Equal(antes.Date.AddDays(1), FechaCompras())
        Assert.Equal(1, CInt(ModuleDatabase.Scalar("SELECT COUNT(*) FROM eAvisoENC WHERE Asunto = 'ARTICULO POR COMPRAR' AND Mensaje LIKE '%T3CIE%'")))
        Assert.Contains("T3CIE1", CStr(ModuleDatabase.Scalar("SELECT Mensaje FROM eAvisoENC WHERE Mensaje LIKE '%T3CIE%'")))
    End Sub

    ' ---- ABRECOM ----
    <Fact>
    Public Sub AbreComOpensThePurchasesDayOnThePickedDate()
        Dim elegida = FechaCompras().Date.AddDays(-1)
        Dim msgs = Run("ABRECOM", Sub(f)
                                      ScreenUser.Field(Of DateTimePicker)(f, "DateEdit1").Value = elegida
                                      ScreenUser.Click(f, "SimpleButton1")
                                  End Sub)
        Assert.Contains("Proceso Terminado.", msgs)
        Assert.Equal(elegida, FechaCompras())
        ' The notice writes day, month and year without zero padding, e.g. 5/3/2024 rather than
        ' 05/03/2024.
        Assert.Equal(String.Format("Apertura de dia. Fecha de compras: {0}/{1}/{2}", elegida.Day, elegida.Month, elegida.Year),
                     ModuleDatabase.Scalar("SELECT Mensaje FROM eAvisoENC WHERE Asunto = 'FECHA DE COMPRAS' ORDER BY num_doc DESC LIMIT 1"))
    End Sub

    ' ---- RCFROMINV ----
    Private Shared Function RunRcFromInv(ByVal preview As DataTable) As List(Of String)
        Return Run("RCFROMINV", Sub(f)
                                    ' Only group T3RC is asked for, with ordering "C". T3RC1 is
                                    ' expected before T3RC2 although T3RC2 was created first.
                                    ScreenUser.Field(Of TextBox)(f, "txtGrupo").Text = "T3RC"
                                    ScreenUser.Field(Of TextBox)(f, "txtOrdenacion").Text = "C"
                                    ScreenUser.Click(f, "btnAceptar")
                                End Sub, preview)
    End Function

    <Fact>
    Public Sub RcFromInvPreviewsTheReplenishmentAndTheLicenceRefuses()
        ' T3RC2 has 0 in stock and a maximum of 4, so it asks for 4. T3RC1 has 2 and a maximum of
        ' 20, so it asks for 18. T3RC3 has 9, at or above its minimum of 5, so it must not appear.
        Articulo("T3RC2", "T3RC", 0, 1, 4)
        Articulo("T3RC1", "T3RC", 2, 5, 20)
        Articulo("T3RC3", "T3RC", 9, 5, 20)
        ' A purchasing project id lets the option pass its project check and reach the licence
        ' request. The Finally clears it again, because RcFromInvWithoutPurchasingProjectSaysSo
        ' expects no project.
        ModuleDatabase.Scalar("UPDATE INV_Config_GeneralENC SET IdProyectoCompras = '7' WHERE num_doc = 1")
        Dim preview As New DataTable
        Dim msgs As List(Of String)
        Try
            msgs = RunRcFromInv(preview)
        Finally
            ModuleDatabase.Scalar("UPDATE INV_Config_GeneralENC SET IdProyectoCompras = NULL WHERE num_doc = 1")
        End Try
        Assert.Equal("T3RC1:18;T3RC2:4", String.Join(";", preview.Rows.Cast(Of DataRow).Select(Function(r) r("CLAVE ARTICULO") & ":" & CDec(r("SOLICITAR")).ToString("0"))))
        ' Exactly two messages are expected: the confirmation question, then the licence refusal
        ' that stops the RC.
        Assert.Equal(2, msgs.Count)
        Assert.StartsWith("¿Desea generar Requisición para Compra", msgs(0))
        Assert.StartsWith("Error en INP04001.GenerarRC.El servicio de licencias rechazó", msgs(1))
    End Sub

    <Fact>
    Public Sub RcFromInvWithoutPurchasingProjectSaysSo()
        ' With IdProyectoCompras left NULL, the option must stop with the missing-project message.
        Articulo("T3RC4", "T3RC", 0, 1, 4)
        Dim msgs = RunRcFromInv(New DataTable)
        Assert.Contains("No se puede generar la Req. para Compra porque no se ha configurado un proyecto de compras en la Cofiguración General", msgs)
    End Sub

    ''' <summary>
    ''' Behind the licence check: what xINP04001.GenerarRC does once the licence server hands it the purchasing project,
    ''' here a database of its own that CHKCOM built: the replenishment rows become an RC saved there and read back.
    ''' </summary>
    <Fact>
    Public Sub RcFromInvBehindTheLicenceSavesTheRcInThePurchasingProject()
        ' T3RB1 has 1 in stock and a maximum of 10, so it asks for 9. T3RB2 has 0 and a maximum of
        ' 5, so it asks for 5. Both carry the 16 tax rate from Articulo.
        Articulo("T3RB1", "T3RB", 1, 3, 10)
        Articulo("T3RB2", "T3RB", 0, 2, 5)
        Dim sistema As New MySqlConnectionStringBuilder(ModuleDatabase.Connection)
        Dim proyecto = SqlHelper.BuildSQLConnectionString(sistema.Server, sistema.UserID, sistema.Password, sistema.Database & "_compras")
        ' A separate database named after the main one plus "_compras" is dropped and created
        ' again, so every run starts it empty.
        ModuleDatabase.Scalar(String.Format("DROP DATABASE IF EXISTS `{0}_compras`; CREATE DATABASE `{0}_compras`", sistema.Database))
        ' CHKCOM runs while INVENT_CONNECTION points at the new database, so its books are built
        ' there. The Finally restores the main connection even if the assertion fails.
        Environment.SetEnvironmentVariable("INVENT_CONNECTION", proyecto)
        Try
            Assert.Contains("Proceso de verificación terminado correctamente.", ModuleDatabase.RunOption("CHKCOM"))
        Finally
            Environment.SetEnvironmentVariable("INVENT_CONNECTION", sistema.ConnectionString)
        End Try

        ' xINP04001.GenerarRC after proxy.GetProject:
        Dim parameters As New Hashtable From {{"@CVEGRP", "T3RB"}, {"@ORDENARX", "N"}}
        ' The replenishment rows come from the main database. They give the columns read below:
        ' FOLIO, SOLICITAR, CLAVE ARTICULO and DESCRIPCION ARTICULO.
        Dim datos = SqlHelper.GetTableFromStoredProcedure("sp_MaximosyMinimos1", parameters, ModuleDatabase.Connection)
        ' The RC's dates, department and document type come from the project database's own
        ' configuration.
        Dim cfg = New Com.BusinessLayer.CLS_ConfigGeneralBAL().GetEntityObject("num_doc = 1", proyecto)
        Dim doc As New Com.EntityObjects.CLS_DocumentoGeneralInfo
        For Each row As DataRow In datos.Rows
            ' FOLIO is used to load the catalogue article from the main database; its Tax and IEPS
            ' become the line's rates.
            Dim producto = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_ProductBAL().GetEntityObject(CInt(row("FOLIO")))
            doc.Detalle.Add(New Linea With {
                .Cantidad = CDbl(row("SOLICITAR")), .Codigo = row("CLAVE ARTICULO").ToString, .Descripcion = row("DESCRIPCION ARTICULO").ToString,
                .PorcIVA = Convert.ToDouble(producto.Tax), .PorcIEPS = producto.IEPS})
        Next
        With doc
            .DoctoOrigen = 1 / 10 : .FechaDocumento = cfg.fhaSistema : .FechaEntrega = cfg.fhaSistema : .ClaveDepartamen = cfg.DeptoAjustes
            .NombreDepartame = cfg.NombreDepto : .Estatus = "N" : .TipodeDocumento = cfg.ID_RC : .Prioridad = "N" : .TipoDescuento = 0 : .TipodeIVA = "2"
        End With
        Dim bal As New Com.BusinessLayer.CLS_DocumentoGeneralBAL
        ' The RC is saved and read back through the project connection string, not the default
        ' connection.
        Dim folio = bal.Save(doc, proyecto)
        Dim leido = bal.GetEntityObject(folio, proyecto)

        Assert.Equal("1", leido.NumReqCompra)
        Assert.Equal(CDbl(cfg.ID_RC), leido.TipodeDocumento)
        ' Quantities and rates survive the round trip: 9 and 5 units, each at 16.
        Assert.Equal("T3RB1:9:16;T3RB2:5:16", String.Join(";", leido.Detalle.Select(Function(d) d.Codigo & ":" & d.Cantidad & ":" & d.PorcIVA)))
        ' No T3RB line may reach the main database's purchase detail, which shows the RC was
        ' written only to the project database.
        Assert.Equal(0, CInt(ModuleDatabase.Scalar("SELECT COUNT(*) FROM COM_DocumentoGeneralDET WHERE Codigo LIKE 'T3RB%'")))
    End Sub

    ' ---- ESTATUS ----
    ''' <summary>An entry for an order (OC) and an exit of the inventory system date; returns the entry's and the order's num_doc.</summary>
    Private Shared Function EntradaDeOrden(ByVal Clave As String, ByVal EstatusEntrada As String) As Integer()
        ' Both articles start at zero stock, so stock later comes only from the entry and the exit
        ' made here.
        Articulo(Clave & "A", Clave, 0, 0, 0)
        Articulo(Clave & "B", Clave, 0, 0, 0)
        ' The order (type 2) has 10 of A and 6 of B at 5 each. When the entry will be cancelled
        ' ("C"), the lines still lack their full quantity. Otherwise they count as fully received.
        Dim oc = DocCompras(2, "N", New Linea With {.Codigo = Clave & "A", .Cantidad = 10, .PrecioUnitario = 5, .CantFaltante = If(EstatusEntrada = "C", 10, 0)},
                            New Linea With {.Codigo = Clave & "B", .Cantidad = 6, .PrecioUnitario = 5, .CantFaltante = If(EstatusEntrada = "C", 6, 0)})
        Dim fecha = CDate(ModuleDatabase.Scalar("SELECT fhaSistema FROM INV_Config_GeneralENC WHERE num_doc = 1"))
        Dim bal As New Inv.BusinessLayer.CLS_DocumentoGeneralBAL
        ' The entry (type 1) is linked to the order through the order number read back from the
        ' saved order.
        Dim entrada As New Inv.EntityObjects.CLS_DocumentoGeneralInfo With {.TipodeDocumento = 1, .Estatus = EstatusEntrada, .FechaDocumento = fecha,
            .OrdendeCompra = New Com.BusinessLayer.CLS_DocumentoGeneralBAL().GetEntityObject(oc).OrdendeCompra}
        entrada.Detalle.Add(New Inv.EntityObjects.CLS_DocumentoGeneralDETInfo With {.Codigo = Clave & "A", .Cantidad = 10, .PrecioUnitario = 5})
        entrada.Detalle.Add(New Inv.EntityObjects.CLS_DocumentoGeneralDETInfo With {.Codigo = Clave & "B", .Cantidad = 6, .PrecioUnitario = 5})
        ' The exit takes 4 of A, so an active entry leaves A at 10 - 4 = 6 and B at 6.
        Dim salida As New Inv.EntityObjects.CLS_DocumentoGeneralInfo With {.TipodeDocumento = 2, .Estatus = "A", .FechaDocumento = fecha}
        salida.Detalle.Add(New Inv.EntityObjects.CLS_DocumentoGeneralDETInfo With {.Codigo = Clave & "A", .Cantidad = 4, .PrecioUnitario = 5})
        Dim n = bal.Save(entrada)
        bal.Save(salida)
        Return {n, oc}
    End Function

    Private Shared Function CambiaEstatus(ByVal Documento As Integer, ByVal Estatus As String, ByVal preview As DataTable) As List(Of String)
        Return Run("ESTATUS", Sub(f)
                                  ' The option's grid is filtered by document type first, so the
                                  ' row for Documento can be found.
                                  Dim tipos = ScreenUser.Field(Of ComboBox)(f, "cmbTipoDocumento")
                                  tipos.SelectedIndex = tipos.FindStringExact("ENTRADA POR COMPRA")
                                  Dim grid = ScreenUser.Field(Of DataGridView)(f, "grdDocumentosGenerales")
                                  ' First throws if the entry is not in the grid, which fails the
                                  ' test rather than changing another document.
                                  grid.CurrentCell = grid.Rows.Cast(Of DataGridViewRow).First(Function(r) CInt(r.Cells("Id").Value) = Documento).Cells("Id")
                                  ' The new status is set by value, "C" or "A", not by its shown
                                  ' text.
                                  ScreenUser.Field(Of ComboBox)(f, "cmbStatus").SelectedValue = Estatus
                                  ScreenUser.Click(f, "Button1")
                              End Sub, preview)
    End Function

    <Fact>
    Public Sub EstatusCancelsAnEntryReopensItsOrderAndRecalculatesStock()
        Dim docs = EntradaDeOrden("T3ES", "A")
        ' Saving the active entry already marked the order "A" before any status change.
        Assert.Equal("A", EstatusCompras(docs(1)))
        Dim preview As New DataTable
        Dim msgs = CambiaEstatus(docs(0), "C", preview)
        Assert.Contains("Se ha finalizado el proceso de cambio de Estatus y de Recálculo exitosamente", msgs)
        Assert.Equal("C", ModuleDatabase.Scalar("SELECT Estatus FROM INV_DocumentoGeneralENC WHERE num_doc = @p0", docs(0)))
        Assert.Equal("N", EstatusCompras(docs(1)))
        ' Cancelling the entry makes both order lines lack their full 10 and 6 again, and the
        ' order returns to "N".
        Assert.Equal("T3ESA,10;T3ESB,6", Filas("SELECT Codigo, CantFaltante FROM COM_DocumentoGeneralDET WHERE num_doc = @p0 ORDER BY Codigo", docs(1)))
        ' Recalculating without the entry leaves only the exit: A is 0 - 4 = -4 and B is 0.
        Assert.Equal("T3ESA,-4;T3ESB,0", Filas("SELECT Clave, Exis_TeorU FROM eProductENC WHERE Clave LIKE 'T3ES%' ORDER BY Clave"))
        ' The option's preview must show a row for T3ESA.
        Assert.Equal(1, preview.Select("CLAVE = 'T3ESA'").Length)
    End Sub

    <Fact>
    Public Sub EstatusOutOfCancelledSuppliesItsOrderAgain()
        Dim docs = EntradaDeOrden("T3EO", "C")
        Dim msgs = CambiaEstatus(docs(0), "A", New DataTable)
        Assert.Contains("Se ha finalizado el proceso de cambio de Estatus y de Recálculo exitosamente", msgs)
        ' Activating the entry received the order in full, so its lines show nothing missing and
        ' it becomes "A".
        Assert.Equal("A", EstatusCompras(docs(1)))
        Assert.Equal("T3EOA,0;T3EOB,0", Filas("SELECT Codigo, CantFaltante FROM COM_DocumentoGeneralDET WHERE num_doc = @p0 ORDER BY Codigo", docs(1)))
        ' With the entry active, A is 10 - 4 = 6 and B is 6.
        Assert.Equal("T3EOA,6;T3EOB,6", Filas("SELECT Clave, Exis_TeorU FROM eProductENC WHERE Clave LIKE 'T3EO%' ORDER BY Clave"))
    End Sub

    ' ---- SURTEREQ ----
    <Fact>
    Public Sub SurteReqMakesTheExitAndThePurchaseDocuments()
        ' T3SRA has 40 units costing 1200 in total, which is 30 each. T3SRB has 2 units at 60.
        Articulo("T3SRA", "T3SR", 40, 5, 50, 1200)
        Articulo("T3SRB", "T3SR", 2, 5, 20, 60)
        ' Line A asks to take out 4. Line B asks to buy 10 and to get 3 from the warehouse. Each
        ' line's Existencia, Minimo and Maximo match its article.
        Dim req = DocCompras(1, "PS",
            New Linea With {.Codigo = "T3SRA", .Existencia = 40, .Minimo = 5, .Maximo = 50, .CantSalidas = 4},
            New Linea With {.Codigo = "T3SRB", .Existencia = 2, .Minimo = 5, .Maximo = 20, .CantReqCompra = 10, .CantReqAlmacen = 3})
        ' The requisition number is passed as the option's argument, so no window is driven.
        Dim msgs = ModuleDatabase.RunOption("SURTEREQ", req.ToString)

        Dim r = ModuleDatabase.Table("SELECT Estatus, DoctoSD, DoctoRC, DoctoRA FROM COM_DocumentoGeneralENC WHERE num_doc = @p0", req).Rows(0)
        Assert.Equal("SP", r("Estatus"))
        ' One message lists the three folios, each line ending in vbCrLf.
        Assert.Equal(String.Format("Se generó correctamente Docto de Salida a Depto. Folio: {0}{3}Se generó correctamente Requisición para Compra. Folio: {1}{3}Se generó correctamente Requisición a Almacen. Folio {2}{3}",
                                   CInt(r("DoctoSD")), CInt(r("DoctoRC")), CInt(r("DoctoRA")), vbCrLf), Assert.Single(msgs))
        ' The exit line is priced at 1200 / 40 = 30. Its total is 4 × 30 = 120, plus 16% tax,
        ' which is 139.2.
        Assert.Equal("2,A,D1,T3SRA,4,30,139.2", Filas("SELECT h.TipodeDocumento, h.Estatus, h.ClaveDepartamen, d.Codigo, d.Cantidad, d.PrecioUnitario, h.TotalGeneral " &
                                                       "FROM INV_DocumentoGeneralENC h JOIN INV_DocumentoGeneralDET d ON d.CVE_ENC = h.CVE_ENC WHERE h.num_doc = @p0", r("DoctoSD")))
        ' Taking out 4 leaves T3SRA at 40 - 4 = 36.
        Assert.Equal("36", Filas("SELECT Exis_TeorU FROM eProductENC WHERE Clave = 'T3SRA'"))
        Const docto = "SELECT h.TipodeDocumento, h.Estatus, h.DoctoOrigen, d.Codigo, d.Cantidad FROM COM_DocumentoGeneralENC h JOIN COM_DocumentoGeneralDET d ON d.CVE_ENC = h.CVE_ENC WHERE h.num_doc = @p0"
        ' The RC (type 5, "N") and the warehouse requisition (type 1, "PS") both name the
        ' requisition as DoctoOrigen. Each holds only T3SRB's quantity for its purpose: 10 and 3.
        Assert.Equal("5,N," & req & ",T3SRB,10", Filas(docto, r("DoctoRC")))
        Assert.Equal("1,PS," & req & ",T3SRB,3", Filas(docto, r("DoctoRA")))
    End Sub

    ''' <summary>Each line is checked against its own article: an article not in the catalogue counts as 0, and a line whose stock moved stops the whole run.</summary>
    <Fact>
    Public Sub SurteReqChecksEachLineAgainstItsOwnArticle()
        Articulo("T3SCA", "T3SC", 40, 5, 50, 1200)
        ' The second line is for an article that was never created; the run must still complete
        ' it.
        Dim especial = DocCompras(1, "PS",
            New Linea With {.Codigo = "T3SCA", .Existencia = 40, .Minimo = 5, .Maximo = 50, .CantSalidas = 1},
            New Linea With {.Codigo = "T3SC-ESPECIAL", .CantReqCompra = 2})
        ' Running especial first takes T3SCA from 40 to 39. The 40 recorded on this requisition no
        ' longer matches, so it must be refused.
        Dim movida = DocCompras(1, "PS",
            New Linea With {.Codigo = "T3SCA", .Existencia = 40, .Minimo = 5, .Maximo = 50, .CantSalidas = 1})

        ModuleDatabase.RunOption("SURTEREQ", especial.ToString)
        Dim msgs = ModuleDatabase.RunOption("SURTEREQ", movida.ToString)

        ' The requisition with the uncatalogued article still finishes as "ST".
        Assert.Equal("ST", EstatusCompras(especial))
        Assert.StartsWith("El proceso no puede ejecutarse, ya que los articulos", Assert.Single(msgs))
        ' The refused requisition keeps "PS" and gets no exit document (DoctoSD 0).
        Assert.Equal("PS,0", Filas("SELECT Estatus, DoctoSD FROM COM_DocumentoGeneralENC WHERE num_doc = @p0", movida))
    End Sub

    ' ---- AUTORIZAOC ----
    <Fact>
    Public Sub AutorizaOcMakesOneOrderPerSupplier()
        Dim p1 = Proveedor("T3AOP1"), p2 = Proveedor("T3AOP2")
        ' For p1: T3AO1 is 5 × 10 = 50, with IVA 16% = 8 and IEPS 8% = 4, and T3AO3 is 3 × 20 = 60
        ' with no tax. That gives 110, 8, 4 and 122. For p2: 2 × 100 = 200, with IVA 32, total
        ' 232. IVA is taken on 50, not on 50 plus IEPS.
        Dim rc = DocCompras(5, "N",
            New Linea With {.Codigo = "T3AO1", .CantAutCompra = 5, .PrecioUnitario = 10, .PorcIVA = 16, .PorcIEPS = 8, .FolioProveedor = p1},
            New Linea With {.Codigo = "T3AO2", .CantAutCompra = 2, .PrecioUnitario = 100, .PorcIVA = 16, .FolioProveedor = p2},
            New Linea With {.Codigo = "T3AO3", .CantAutCompra = 3, .PrecioUnitario = 20, .FolioProveedor = p1})
        Dim msgs = ModuleDatabase.RunOption("AUTORIZAOC", rc.ToString)

        Assert.StartsWith("Se han generado correctamente las Ordenes de Compra:", Assert.Single(msgs))
        Assert.Equal("T3AOP1,N,110,8,4,122;T3AOP2,N,200,32,0,232",
                     Filas("SELECT ClaveProveedor, Estatus, TotalSubTotal, TotalIVA, IEPS, TotalGeneral FROM COM_DocumentoGeneralENC " &
                            "WHERE TipodeDocumento = 2 AND DoctoOrigen = @p0 ORDER BY ClaveProveedor", rc))
        ' Sorted by Codigo, each line appears once under its own supplier's order, with its
        ' quantity and price unchanged.
        Assert.Equal("T3AOP1,T3AO1,5,10;T3AOP2,T3AO2,2,100;T3AOP1,T3AO3,3,20",
                     Filas("SELECT h.ClaveProveedor, d.Codigo, d.Cantidad, d.PrecioUnitario FROM COM_DocumentoGeneralENC h " &
                            "JOIN COM_DocumentoGeneralDET d ON d.CVE_ENC = h.CVE_ENC WHERE h.DoctoOrigen = @p0 ORDER BY d.Codigo", rc))
        ' Once every line is ordered, the requisition becomes "AC".
        Assert.Equal("AC", EstatusCompras(rc))
    End Sub

    ''' <summary>
    ''' Lines a requisition cannot fully order: one whose supplier is not in the catalogue gets an order without
    ''' supplier, one with no supplier keeps the requisition open, and a second run orders no line twice.
    ''' </summary>
    <Fact>
    Public Sub AutorizaOcOrdersEachLineOnce()
        Dim p1 = Proveedor("T3AUP1")
        ' T3AU1 has a real supplier. T3AU2 has none (FolioProveedor 0). T3AU3 names supplier
        ' 99999, which is not in the catalogue.
        Dim rc = DocCompras(5, "N",
            New Linea With {.Codigo = "T3AU1", .CantAutCompra = 5, .PrecioUnitario = 10, .FolioProveedor = p1},
            New Linea With {.Codigo = "T3AU2", .CantAutCompra = 1, .PrecioUnitario = 10},
            New Linea With {.Codigo = "T3AU3", .CantAutCompra = 2, .PrecioUnitario = 10, .FolioProveedor = 99999})
        ModuleDatabase.RunOption("AUTORIZAOC", rc.ToString)
        ' The second run finds nothing left to order and must create no document.
        Dim msgs = ModuleDatabase.RunOption("AUTORIZAOC", rc.ToString)

        Assert.Equal("No se generó ningún documento de Orden de Compra", Assert.Single(msgs))
        ' T3AU2 was never ordered, so the requisition stays "N" instead of "AC".
        Assert.Equal("N", EstatusCompras(rc))
        ' Only T3AU1 and T3AU3 were ordered, each once. T3AU3's order has no supplier key, which
        ' shows as an empty first column.
        Assert.Equal("T3AUP1,T3AU1,5;,T3AU3,2", Filas("SELECT h.ClaveProveedor, d.Codigo, d.Cantidad FROM COM_DocumentoGeneralENC h " &
                                                      "JOIN COM_DocumentoGeneralDET d ON d.CVE_ENC = h.CVE_ENC WHERE d.DocReqCompra = @p0 ORDER BY d.Codigo", rc))
    End Sub

    ''' <summary>A purchase document saved without a connection keeps its FueFaltante, as one saved with a connection does.</summary>
    <Fact>
    Public Sub SaveWritesFueFaltante()
        Dim bal As New Com.BusinessLayer.CLS_DocumentoGeneralBAL
        ' Saved through the overload without a connection string, then read back the same way.
        Dim n = bal.Save(New Com.EntityObjects.CLS_DocumentoGeneralInfo With {.TipodeDocumento = 2, .Estatus = "N", .FueFaltante = "S", .FechaDocumento = Now, .FechaEntrega = Now})
        Assert.Equal("S", bal.GetEntityObject(n).FueFaltante)
    End Sub

    <Fact>
    Public Sub AnOrderRequestKeepsItsOwnPaymentAmountAndRate()
        Dim dal As New Com.DataLayer.CLS_OrdenesPedidosDAL With {.ConnectionString = ModuleDatabase.Connection}
        ' The payment amount 40 and payment rate 20 differ from Monto 100 and TipodeCambio 1, so a
        ' mix-up between them would show.
        Dim numDoc = dal.Insert(New Com.EntityObjects.CLS_OrdenPedidoInfo With {
            .NumeroOrdendeCompra = "T3OP", .Monto = "100", .TipodeCambio = "1", .MontodePago = "40", .TipodeCambioPago = "20"})
        ' Both columns are cast to whole numbers so the stored values compare as "40|20" whatever
        ' their decimal scale.
        Assert.Equal("40|20", ModuleDatabase.Scalar("SELECT CONCAT(CAST(MontodePago AS SIGNED), '|', CAST(TipodeCambioPag AS SIGNED)) FROM Pedido_OrdenTerraENC WHERE num_doc = @p0", numDoc))
    End Sub
End Class

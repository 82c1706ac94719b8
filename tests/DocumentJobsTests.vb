Imports System.IO
Imports MySqlConnector
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.Satelites.InventCore.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.InventCore.DataLayer
Imports LORVAVEX.MINETRA.Satelites.InventCore.EntityObjects
Imports Inv = LORVAVEX.MINETRA.Satelites.InventCore

''' <summary>
''' REPLICATE, TRASPASO, INVFISICO, POLIZAAJUSTE. The warehouse project (Id 2 of the
''' project list INVENT_PROJECTS names) is a second database, &lt;test database&gt;_alm2, built by CHK;
''' a warehouse of this database points to it.
''' </summary>
<Collection("Module")>
Public Class DocumentJobsTests
    Implements IDisposable

    ''' <summary>
    ''' Connection string of the warehouse database. It is Shared and set only once, so only the
    ''' first test instance of the run drops, creates and builds that database, and Alm can only
    ''' work after it is set.
    ''' </summary>
    Private Shared AlmConnection As String
    ''' <summary>
    ''' Path of the project list written once in the constructor, then put into INVENT_PROJECTS
    ''' before each test.
    ''' </summary>
    Private Shared ProjectsFile As String
    ''' <summary>
    ''' Read as each test instance is built, before the constructor changes the variable, so Dispose
    ''' can put back whatever value was there before.
    ''' </summary>
    Private ReadOnly OldProjects As String = Environment.GetEnvironmentVariable("INVENT_PROJECTS")

    Public Sub New(ByVal db As ModuleDatabase)
        ' Later instances skip this block and reuse AlmConnection and ProjectsFile.
        If AlmConnection Is Nothing Then
            Dim main = ModuleDatabase.Connection
            Dim alm As New MySqlConnectionStringBuilder(main)
            ' The warehouse database takes the main name plus "_alm2", e.g. invent_test gives
            ' invent_test_alm2, on the same server and with the same user.
            alm.Database &= "_alm2"
            ' A copy with no database selected, so the connection can open while the target
            ' database does not exist yet.
            Dim server As New MySqlConnectionStringBuilder(main) With {.Database = ""}
            Exec(server.ConnectionString, String.Format("DROP DATABASE IF EXISTS `{0}`; CREATE DATABASE `{0}`", alm.Database))
            ' CHK runs on whichever database INVENT_CONNECTION names at that moment, so pointing
            ' it at the warehouse makes CHK build the module there.
            Environment.SetEnvironmentVariable("INVENT_CONNECTION", alm.ConnectionString)
            Try
                ModuleDatabase.RunOption("CHK")
            Finally
                ' In Finally, so a failing CHK still leaves every later call on the main database.
                Environment.SetEnvironmentVariable("INVENT_CONNECTION", main)
            End Try
            ' Named after the warehouse database, so two test databases on one machine do not
            ' write the same file.
            ProjectsFile = Path.Combine(Path.GetTempPath(), alm.Database & "_projects.xml")
            ' The only project entry, Id 2, takes its server, port, user, password and database
            ' from the warehouse connection; it is what ties project 2 to the second database.
            Call New XElement("Projects", New XElement("Project", New XAttribute("Id", 2), New XAttribute("Name", "Almacen 2"),
                New XAttribute("EbookServer", alm.Server & ":" & alm.Port), New XAttribute("EbookUser", alm.UserID),
                New XAttribute("EbookPassword", alm.Password), New XAttribute("EbookDatabase", alm.Database))).Save(ProjectsFile)
            ' Set last, so if any step above throws, the next instance tries the whole setup
            ' again.
            AlmConnection = alm.ConnectionString
        End If
        ' Set on every instance, because one test clears the variable and Dispose restores the
        ' earlier value.
        Environment.SetEnvironmentVariable("INVENT_PROJECTS", ProjectsFile)
        ' CHK loads INV_Proyectos from the project list; the warehouse (entry by transfer: type 11) points to project 2.
        If ModuleDatabase.Scalar("SELECT num_doc FROM INV_ProyectosENC WHERE Clave = '2'") Is Nothing Then ModuleDatabase.RunOption("CHK")
        ' The warehouse is added only when none points to project 2, so repeated instances do not
        ' stack duplicate rows.
        If CInt(ModuleDatabase.Scalar("SELECT COUNT(*) FROM INV_AlmacenesENC a JOIN INV_ProyectosENC p ON p.num_doc = a.ProyectoID WHERE p.Clave = '2'")) = 0 Then
            ' Inserted through the DAL with ProyectoID taken from Proyecto, so the new warehouse
            ' belongs to project 2 of this database.
            Call New CLS_AlmacenDAL().Insert(New CLS_AlmacenInfo With {.Descripcion = "Almacen 2", .ProyectoID = Proyecto, .EntradaTraspaso = 11})
        End If
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Undoes the constructor's INVENT_PROJECTS, so the other test classes in the collection
        ' see the earlier project list.
        Environment.SetEnvironmentVariable("INVENT_PROJECTS", OldProjects)
    End Sub

    Private Shared ReadOnly Property Proyecto As Integer
        Get
            ' Read afresh on each use. With no project of Clave '2', Scalar returns Nothing and
            ' CInt turns it into 0.
            Return CInt(ModuleDatabase.Scalar("SELECT num_doc FROM INV_ProyectosENC WHERE Clave = '2'"))
        End Get
    End Property

    Private Shared Function BookId(ByVal name As String) As String
        ' The book's key as text, as REPLICATE takes it. An unknown name makes Scalar return
        ' Nothing, and ToString then throws NullReferenceException.
        Return ModuleDatabase.Scalar("SELECT cve_bloq FROM dbconf_bloq WHERE des_bloq = @p0", name).ToString
    End Function

    Private Shared Function Exec(ByVal conn As String, ByVal sql As String, ParamArray values As Object()) As Object
        ' A new connection for each call, closed on return, so calls can switch between the two
        ' databases without shared state.
        Using c As New MySqlConnection(conn)
            c.Open()
            Using cmd As New MySqlCommand(sql, c)
                For i = 0 To values.Length - 1
                    cmd.Parameters.AddWithValue("@p" & i, values(i))
                Next
                Return cmd.ExecuteScalar()
            End Using
        End Using
    End Function

    ''' <summary>A value read from the warehouse project's database.</summary>
    Private Shared Function Alm(ByVal sql As String, ParamArray values As Object()) As Object
        ' Works only after the constructor has set AlmConnection.
        Return Exec(AlmConnection, sql, values)
    End Function

    ''' <summary>Lines "Codigo=Cantidad,..." of the documents of one type whose REF2 is ref.</summary>
    Private Const Lineas = "SELECT GROUP_CONCAT(d.Codigo, '=', CAST(d.Cantidad AS SIGNED) ORDER BY d.Codigo) FROM INV_DocumentoGeneralENC h " &
        "JOIN INV_DocumentoGeneralDET d ON d.CVE_ENC = h.CVE_ENC WHERE h.TipodeDocumento = @p0 AND h.REF2 = @p1"
    Private Const Existencias = "SELECT GROUP_CONCAT(Clave, '=', CAST(Exis_TeorU AS SIGNED) ORDER BY Clave) FROM eProductENC WHERE Clave LIKE @p0"

    ''' <summary>Products code=units at price, brought into stock by one direct entry (type 5) of the system date.</summary>
    Private Shared Sub Entrada(ParamArray lines As Object())
        Dim doc As New CLS_DocumentoGeneralInfo With {.TipodeDocumento = 5, .Estatus = "N", .TipodeIVA = "1", .TipoDescuento = "0",
            .FechaDocumento = New CLS_ConfigGeneralBAL().GetEntityObject("num_doc = 1").fhaSistema}
        ' Arguments come in threes: code, units, price. A count that is not a multiple of three
        ' runs past the end of the array.
        For i = 0 To lines.Length - 1 Step 3
            ' Each product is created in the main database before its line refers to it.
            Call New CLS_eProductDAL().Insert(New CLS_ProductInfo With {.Code = lines(i), .Description = "Producto " & lines(i)}, ModuleDatabase.Connection)
            ' SubTotal is units times price, e.g. 10 at 2 gives 20.
            doc.Detalle.Add(New CLS_DocumentoGeneralDETInfo With {.Codigo = lines(i), .Cantidad = lines(i + 1), .PrecioUnitario = lines(i + 2), .SubTotal = lines(i + 1) * lines(i + 2)})
        Next
        ' Later stock assertions rely on this save raising each product's stock by its units, e.g.
        ' T2TA to 10 before a transfer takes 4.
        Call New CLS_DocumentoGeneralBAL().Save(doc)
    End Sub

    ''' <summary>
    ''' REPLICATE takes a book key and a record number, and a successful run shows no message. The
    ''' brand is replicated twice; GROUP_CONCAT would list both names if the second run had added a
    ''' copy instead of changing the first.
    ''' </summary>
    <Fact>
    Public Sub ReplicateCopiesTheRecordIntoTheWarehouseProjectsDatabase()
        Dim marca As New CLS_MarcaArticuloInfo With {.Clave = "T2M", .Nombre = "Marca T2"}
        marca.Id = New CLS_MarcaArticuloDAL().Insert(marca)
        Dim product = New CLS_eProductDAL().Insert(New CLS_ProductInfo With {.Code = "T2R", .Description = "Producto T2R", .Unit = "PZA"}, ModuleDatabase.Connection)
        Assert.Empty(ModuleDatabase.RunOption("REPLICATE", BookId("INV_Marcas"), marca.Id.ToString))
        Assert.Empty(ModuleDatabase.RunOption("REPLICATE", BookId("eProduct"), product.ToString))
        marca.Nombre = "Marca T2 cambiada"
        Call New CLS_MarcaArticuloDAL().Update(marca)
        Assert.Empty(ModuleDatabase.RunOption("REPLICATE", BookId("INV_Marcas"), marca.Id.ToString))
        Assert.Equal("Marca T2 cambiada", Alm("SELECT GROUP_CONCAT(Nombre) FROM INV_MarcasENC WHERE Clave = 'T2M'"))
        Assert.Equal("Producto T2R|PZA", Alm("SELECT GROUP_CONCAT(Descripcion, '|', Medida) FROM eProductENC WHERE Clave = 'T2R'"))
    End Sub

    ''' <summary>
    ''' The supplier is read back here before REPLICATE runs, so a missing interior number in the
    ''' warehouse is the replication's doing, not the save's.
    ''' </summary>
    <Fact>
    Public Sub ReplicateOfASupplierKeepsItsInteriorNumber()
        Dim supplier = New CLS_SupplierBAL().Save(New Inv.EntityObjects.CLS_SupplierInfo With {.RFC = "T2RFC", .Clave = "T2RFC", .RazonSocial = "Proveedor T2", .NoInterior = "4-B", .DiasCredito = "0"})
        Assert.Equal("4-B", New CLS_SupplierBAL().GetSupplier(supplier).NoInterior)
        Assert.Empty(ModuleDatabase.RunOption("REPLICATE", BookId("eSupplier"), supplier.ToString))
        ' The header table name is resolved through the warehouse connection.
        Assert.Equal("4-B", Alm("SELECT NoInterior FROM " & GetHeaderTableName("eSupplier", AlmConnection) & " WHERE RFC = 'T2RFC'"))
    End Sub

    ''' <summary>
    ''' Expects "2|98:5101,99:5102": the group's Tipo, then each department line as
    ''' CveDepto:CuentaContable in code order. Both the header field and both lines must therefore
    ''' reach the warehouse.
    ''' </summary>
    <Fact>
    Public Sub ReplicateOfAGroupCopiesItsTypeAndDepartmentLines()
        Dim group As New CLS_GrupoArticuloInfo With {.Tipo = 2, .Clave = "T2G", .Descripcion = "Grupo T2"}
        group.Detalle.Add(New CLS_GrupoArticuloDETInfo With {.CveDepto = "98", .Departamento = "Uno", .CuentaContable = "5101"})
        group.Detalle.Add(New CLS_GrupoArticuloDETInfo With {.CveDepto = "99", .Departamento = "Dos", .CuentaContable = "5102"})
        Dim id = New CLS_GrupoArticuloDAL().Insert(group)
        Assert.Empty(ModuleDatabase.RunOption("REPLICATE", BookId("INV_Grupos"), id.ToString))
        Assert.Equal("2|98:5101,99:5102", Alm("SELECT CONCAT(CAST(h.Tipo AS SIGNED), '|', GROUP_CONCAT(d.CveDepto, ':', d.CuentaContable ORDER BY d.CveDepto)) " &
            "FROM INV_GruposENC h JOIN INV_GruposDET d ON d.CVE_ENC = h.CVE_ENC WHERE h.Clave = 'T2G' GROUP BY h.Tipo"))
    End Sub

    ''' <summary>
    ''' Two cases that must both copy nothing: first no INVENT_PROJECTS at all, then a project list
    ''' but TipoAlmacen set to '2'. In both, REPLICATE still shows no message.
    ''' </summary>
    <Fact>
    Public Sub ReplicateCopiesNothingWithoutAProjectListOrWhenTheWarehouseTypeIsNotOne()
        Dim id = New CLS_MarcaArticuloDAL().Insert(New CLS_MarcaArticuloInfo With {.Clave = "T2N", .Nombre = "Sin copia"})
        Environment.SetEnvironmentVariable("INVENT_PROJECTS", Nothing)
        Assert.Empty(ModuleDatabase.RunOption("REPLICATE", BookId("INV_Marcas"), id.ToString))
        Environment.SetEnvironmentVariable("INVENT_PROJECTS", ProjectsFile)
        Exec(ModuleDatabase.Connection, "UPDATE INV_Config_GeneralENC SET TipoAlmacen = '2' WHERE num_doc = 1")
        Try
            Assert.Empty(ModuleDatabase.RunOption("REPLICATE", BookId("INV_Marcas"), id.ToString))
        Finally
            ' In Finally, so the type goes back to '1' and later tests still replicate even if the
            ' assertion fails.
            Exec(ModuleDatabase.Connection, "UPDATE INV_Config_GeneralENC SET TipoAlmacen = '1' WHERE num_doc = 1")
        End Try
        ' Alm returns Nothing when no row matches, so Null means the brand never reached the
        ' warehouse.
        Assert.Null(Alm("SELECT num_doc FROM INV_MarcasENC WHERE Clave = 'T2N'"))
    End Sub

    ''' <summary>
    ''' ReplicateToInvet is called directly on each catalogue's business class, with no REPLICATE
    ''' option run.
    ''' </summary>
    <Fact>
    Public Sub CatalogsReplicateTheirOwnRecord()
        Dim dias = New CLS_DiasCreditoBAL().Save(New CLS_DiasCreditoInfo With {.Dias = 45, .Descripcion = "45 días T2"})
        Dim estatus = New CLS_EstatusBAL().Save(New CLS_EstatusInfo With {.Clave = "T", .Descripcion = "ESTATUS T2"})
        Dim sino = New CLS_SiNoBAL().Save(New CLS_SiNoInfo With {.Clave = "T", .Descripcion = "Tal vez T2"})
        Call New CLS_DiasCreditoBAL().ReplicateToInvet(dias)
        Call New CLS_EstatusBAL().ReplicateToInvet(estatus)
        Call New CLS_SiNoBAL().ReplicateToInvet(sino)
        Assert.Equal("45 días T2", Alm("SELECT Descripcion FROM INV_DiasCreditoENC WHERE Dias = 45"))
        Assert.Equal("ESTATUS T2", Alm("SELECT Descripcion FROM INV_EstatusENC WHERE Clave = 'T'"))
        Assert.Equal("Tal vez T2", Alm("SELECT Descripcion FROM INV_SiNoENC WHERE Clave = 'T'"))
    End Sub

    <Fact>
    Public Sub CatalogsReplicatedTwiceKeepOneCopy()
        ' Each catalogue's record U is never replicated, so record V gets another number in the warehouse than here.
        Call New CLS_SiNoBAL().Save(New CLS_SiNoInfo With {.Clave = "U", .Descripcion = "Sin copia T2"})
        Dim sino = New CLS_SiNoBAL().Save(New CLS_SiNoInfo With {.Clave = "V", .Descripcion = "Copia T2"})
        Call New CLS_EstatusBAL().Save(New CLS_EstatusInfo With {.Clave = "U", .Descripcion = "SIN COPIA T2"})
        Dim estatus = New CLS_EstatusBAL().Save(New CLS_EstatusInfo With {.Clave = "V", .Descripcion = "COPIA T2"})
        Call New CLS_TipoAlmacenBAL().Save(New CLS_TipoAlmacenInfo With {.Clave = "U", .Descripcion = "Sin copia T2"})
        Dim tipoAlmacen = New CLS_TipoAlmacenBAL().Save(New CLS_TipoAlmacenInfo With {.Clave = "V", .Descripcion = "Copia T2"})
        Call New CLS_TipoDescuentoBAL().Save(New CLS_TipoDescuentoInfo With {.Clave = "U", .Descripcion = "Sin copia T2"})
        Dim tipoDescuento = New CLS_TipoDescuentoBAL().Save(New CLS_TipoDescuentoInfo With {.Clave = "V", .Descripcion = "Copia T2"})
        ' Two runs per catalogue; the second must find the first run's copy rather than add
        ' another row for Clave 'V'.
        For i = 1 To 2
            Call New CLS_SiNoBAL().ReplicateToInvet(sino)
            Call New CLS_EstatusBAL().ReplicateToInvet(estatus)
            Call New CLS_TipoAlmacenBAL().ReplicateToInvet(tipoAlmacen)
            Call New CLS_TipoDescuentoBAL().ReplicateToInvet(tipoDescuento)
        Next
        For Each book In {"INV_SiNo", "INV_Estatus", "INV_TipoAlmacen", "INV_TipoDescuento"}
            ' The book name is on both sides, so a failure shows which catalogue got the wrong
            ' count, e.g. "INV_Estatus 2".
            Assert.Equal(book & " 1", book & " " & Alm("SELECT COUNT(*) FROM " & GetHeaderTableName(book, AlmConnection) & " WHERE Clave = 'V'").ToString)
        Next
    End Sub

    ''' <summary>A transfer of a 4 at 2 and b 1 at 3 to the warehouse of project 2 (its lines are captured in the book).</summary>
    Private Shared Function Traspaso(ByVal a As String, ByVal b As String) As Integer
        ' One transfer line as field values: code, a description built from the code, units and
        ' average price.
        Dim Linea = Function(c As String, u As Integer, p As Integer) New List(Of CLS_FieldValues) From {
            New CLS_FieldValues("Articulo", c), New CLS_FieldValues("Descripcion", "Producto " & c), New CLS_FieldValues("Unidades", u), New CLS_FieldValues("PrecioPromedio", p)}
        ' The header's Almacen field holds the project number from Proyecto, and Estatus starts at
        ' 0, which TRASPASO later sets to 1. Returns the number of the new transfer.
        Return Functions.InsertinBook("INV_TraspasoAlmacen", New List(Of CLS_FieldValues) From {New CLS_FieldValues("Almacen", Proyecto.ToString), New CLS_FieldValues("Estatus", 0)},
            New List(Of List(Of CLS_FieldValues)) From {Linea(a, 4, 2), Linea(b, 1, 3)}, ModuleDatabase.Connection)
    End Function

    ''' <summary>
    ''' Sets the warehouse's system date to this database's date plus days: 0 puts both on the same
    ''' day, 1 puts the warehouse a day ahead.
    ''' </summary>
    Private Shared Sub FechaAlmacen(ByVal days As Integer)
        Dim fecha = CDate(ModuleDatabase.Scalar("SELECT fhaSistema FROM INV_Config_GeneralENC WHERE num_doc = 1"))
        Alm("UPDATE INV_Config_GeneralENC SET fhaSistema = @p0 WHERE num_doc = 1", fecha.AddDays(days))
    End Sub

    ''' <summary>
    ''' Entry of 10 T2TA and 6 T2TB, then a transfer of 4 and 1. Here, the type 12 exit with REF2
    ''' set to the transfer number leaves 6 and 5; the warehouse gets a type 11 entry with the same
    ''' lines.
    ''' </summary>
    <Fact>
    Public Sub TraspasoWritesTheExitHereTheEntryInTheWarehouseAndClosesTheTransfer()
        Entrada("T2TA", 10, 2, "T2TB", 6, 3)
        FechaAlmacen(0)
        ' The warehouse already has T2TA, with a stock the recalculation must put right.
        Call New CLS_eProductDAL().Insert(New CLS_ProductInfo With {.Code = "T2TA"}, AlmConnection)
        ' A stock figure the job must not simply add to.
        Alm("UPDATE eProductENC SET Exis_TeorU = 100 WHERE Clave = 'T2TA'")
        Dim id = Traspaso("T2TA", "T2TB")
        Dim shown = ModuleDatabase.RunOption("TRASPASO", id.ToString)
        Assert.StartsWith("Se generon documentos de traspaso Salida", Assert.Single(shown))
        Assert.Equal("T2TA=4,T2TB=1", ModuleDatabase.Scalar(Lineas, 12, id))
        Assert.Equal("T2TA=6,T2TB=5", ModuleDatabase.Scalar(Existencias, "T2T%"))
        Assert.Equal("T2TA=4,T2TB=1", Alm(Lineas, 11, id))
        ' The warehouse holds 4 and 1: its 100 units of T2TA were recounted rather than raised to
        ' 104, and T2TB, which it lacked before, now exists there.
        Assert.Equal("T2TA=4,T2TB=1", Alm(Existencias, "T2T%"))
        ' Estatus 1 closes the transfer; empty Observaciones show that no error text was written
        ' on it.
        Assert.Equal(1, CInt(ModuleDatabase.Scalar("SELECT Estatus FROM INV_TraspasoAlmacenENC WHERE num_doc = @p0", id)))
        Assert.Equal("", ModuleDatabase.Scalar("SELECT CONCAT(IFNULL(Observaciones1, ''), IFNULL(Observaciones2, '')) FROM INV_TraspasoAlmacenENC WHERE num_doc = @p0", id))
    End Sub

    ''' <summary>
    ''' With the warehouse a day ahead, the job refuses: no exit document is written here and the
    ''' transfer stays at Estatus 0.
    ''' </summary>
    <Fact>
    Public Sub TraspasoWritesNothingWhenTheWarehouseIsOnAnotherDay()
        Entrada("T2XA", 5, 2, "T2XB", 5, 3)
        FechaAlmacen(1)
        Dim id = Traspaso("T2XA", "T2XB")
        Assert.StartsWith("La fecha de Inventario Origen y destino difieren", Assert.Single(ModuleDatabase.RunOption("TRASPASO", id.ToString)))
        ' MySQL returns COUNT(*) as a 64-bit integer, hence 0L.
        Assert.Equal(0L, ModuleDatabase.Scalar("SELECT COUNT(*) FROM INV_DocumentoGeneralENC WHERE TipodeDocumento = 12 AND REF2 = @p0", id))
        Assert.Equal(0, CInt(ModuleDatabase.Scalar("SELECT Estatus FROM INV_TraspasoAlmacenENC WHERE num_doc = @p0", id)))
    End Sub

    ''' <summary>
    ''' INVFISICO takes no parameter. The newest count needs one line per product with num_doc above
    ''' 0, each holding stock, counted units 0, difference counted minus stock, and average price,
    ''' e.g. T2FA 3 0 -3 2.00.
    ''' </summary>
    <Fact>
    Public Sub InvFisicoWritesOneCountWithALinePerProduct()
        Entrada("T2FA", 3, 2, "T2FB", 5, 1.5)
        Assert.Equal("Documento Generado.", Assert.Single(ModuleDatabase.RunOption("INVFISICO")))
        ' The count just written is taken to be the one with the highest number.
        Dim doc = ModuleDatabase.Scalar("SELECT MAX(num_doc) FROM INV_InventarioFisicoENC")
        Assert.Equal(ModuleDatabase.Scalar("SELECT COUNT(*) FROM eProductENC WHERE num_doc > 0"),
                     ModuleDatabase.Scalar("SELECT COUNT(*) FROM INV_InventarioFisicoDET WHERE num_doc = @p0", doc))
        Assert.Equal("T2FA 3 0 -3 2.00,T2FB 5 0 -5 1.50", ModuleDatabase.Scalar("SELECT GROUP_CONCAT(CONCAT_WS(' ', Articulo, CAST(Existencia AS SIGNED), " &
            "CAST(Unidades AS SIGNED), CAST(Diferencia AS SIGNED), CAST(PrecioPromedio AS DECIMAL(9,2))) ORDER BY Articulo) FROM INV_InventarioFisicoDET " &
            "WHERE num_doc = @p0 AND Articulo LIKE 'T2F%'", doc))
    End Sub

    ''' <summary>
    ''' Count against stock: T2PA 8 against 5 gives +3 and a type 10 line of 3; T2PB 2 against 5
    ''' gives -3 and a type 9 line of 3; T2PC 4 against 4 gives no line.
    ''' </summary>
    <Fact>
    Public Sub PolizaAjusteTurnsTheCountsDifferencesIntoAnEntryAndAnExit()
        Entrada("T2PA", 5, 2, "T2PB", 5, 3, "T2PC", 4, 1)
        Dim count As New CLS_InventarioFisicoInfo With {.FechaCaptura = Today}
        For Each l In {New With {.A = "T2PA", .E = 5, .U = 8, .P = 2}, New With {.A = "T2PB", .E = 5, .U = 2, .P = 3}, New With {.A = "T2PC", .E = 4, .U = 4, .P = 1}}
            count.Detalle.Add(New CLS_InventarioFisicoDETInfo With {.Articulo = l.A, .Descripcion = l.A, .Existencia = l.E, .Unidades = l.U, .Diferencia = l.U - l.E, .PrecioPromedio = l.P})
        Next
        Dim id = New CLS_InventarioFisicoBAL().Save(count)
        ' T2PC's stock is forced to 0 after the count is saved, yet the last assertion expects 4
        ' again, though no adjustment line covers T2PC.
        Exec(ModuleDatabase.Connection, "UPDATE eProductENC SET Exis_TeorU = 0 WHERE Clave = 'T2PC'")
        Assert.StartsWith("Se generon documentos de Salida", Assert.Single(ModuleDatabase.RunOption("POLIZAAJUSTE", id.ToString)))
        Assert.Equal("T2PA=3", ModuleDatabase.Scalar(Lineas, 10, id))
        Assert.Equal("T2PB=3", ModuleDatabase.Scalar(Lineas, 9, id))
        ' The job sets the count's Estatus to 1.
        Assert.Equal(1, CInt(ModuleDatabase.Scalar("SELECT Estatus FROM INV_InventarioFisicoENC WHERE num_doc = @p0", id)))
        ' Every product ends at its counted units: 5 plus 3 is 8, 5 minus 3 is 2, and T2PC is at
        ' 4.
        Assert.Equal("T2PA=8,T2PB=2,T2PC=4", ModuleDatabase.Scalar(Existencias, "T2P%"))
    End Sub
End Class

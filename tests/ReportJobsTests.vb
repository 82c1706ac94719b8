Imports System.Globalization
Imports System.Net
Imports System.Net.Sockets
Imports System.IO
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.Satelites.InventCore.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.InventCore.EntityObjects
Imports LORVAVEX.MINETRA.WinForms.eBook
Imports Com = LORVAVEX.MINETRA.Satelites.ComprasCore
Imports Inv = LORVAVEX.MINETRA.Satelites.InventCore

''' <summary>The registered reports, as the host's REPORTE menu runs them, and SENDMAIL.</summary>
<Collection("Module")>
Public Class ReportJobsTests
    Private ReadOnly Db As ModuleDatabase
    ''' <summary>num_doc of the data made once for every report: {OC} order, {RC} requisition, {IF} physical count.</summary>
    Private Shared Folios As Dictionary(Of String, String)

    ''' <summary>
    ''' xUnit builds a new instance for each test case, so the Shared Folios guard makes MakeData
    ''' run only for the first instance; every later test reuses the folios it returned instead of
    ''' saving the documents again.
    ''' </summary>
    Public Sub New(ByVal db As ModuleDatabase)
        Me.Db = db
        If Folios Is Nothing Then Folios = MakeData()
    End Sub

    ' In 2001 (no other test's dates): group T4G with an expense account for department T4D, supplier T4RFC (30 days' credit),
    ' products T4-A..T4-D; entries 401 (Mar 5) and 404 (Apr 2), exit to T4D 402, transfer exit 403, direct exit 405;
    ' stock then A 9, B 3, C -2, D 0. A purchase order, a special requisition (Mar 1) and a count in which only A has units.
    Private Shared Function MakeData() As Dictionary(Of String, String)
        ' The one shared connection serves the product saves and the purchasing saves below; the
        ' other saves are called without it.
        Dim conn = ModuleDatabase.Connection
        Call New CLS_GrupoArticuloBAL().Save(New CLS_GrupoArticuloInfo With {.Clave = "T4G", .Descripcion = "T4 GRUPO",
            .Detalle = New List(Of CLS_GrupoArticuloDETInfo) From {New CLS_GrupoArticuloDETInfo With {.CveDepto = "T4D", .CuentaContable = "T4-GASTO"}}})
        Call New Inv.BusinessLayer.CLS_SupplierBAL().Save(New Inv.EntityObjects.CLS_SupplierInfo With {
            .Clave = "T4S", .RFC = "T4RFC", .RazonSocial = "T4 PROVEEDOR", .DiasCredito = "30", .IsActive = 1})
        ' Each entry is "code,description,minimum,maximum,account". With the final stock these
        ' give the expected situations: T4-B (1..2, stock 3) is SOBRE MAXIMO, T4-C (0..0, stock
        ' -2) and T4-D (1..4, stock 0) are BAJO MINIMO, and T4-D's maximum 4 less stock 0 is the 4
        ' that inv_ReposicionStock asks for.
        For Each p In {"T4-A,ALFA T4,5,20,T4-115", "T4-B,BETA T4,1,2,T4-116", "T4-C,GAMA T4,0,0,T4-115", "T4-D,DELTA T4,1,4,T4-115"}
            Dim f = p.Split(","c)
            Call New CLS_eProductBAL().Save(New CLS_ProductInfo With {.Code = f(0), .Description = f(1), .Unit = "PZA", .Group1 = "T4G",
                .MinQuantity = CDbl(f(2)), .MaxQuantity = CDbl(f(3)), .AccountKey = f(4)}, conn)
        Next
        ' tipo, documento, fecha, proveedor, depto, almacen, factura, lines "clave cantidad precio"
        For Each d In {"1|401|2001-03-05|T4RFC|||T4F1|T4-A 10 2;T4-B 4 5", "2|402|2001-03-10||T4D|||T4-A 6 2",
                       "12|403|2001-03-12|||7||T4-B 1 5", "1|404|2001-04-02|T4RFC|||T4F2|T4-A 5 3", "6|405|2001-04-03|||||T4-C 2 1"}
            ' Fields are read by position as listed in the comment above, so an empty field (no
            ' supplier, department, warehouse or invoice) arrives as an empty string, not Nothing.
            Dim f = d.Split("|"c)
            Dim doc As New CLS_DocumentoGeneralInfo With {.TipodeDocumento = CDbl(f(0)), .Documento = CDbl(f(1)), .Estatus = "A",
                .FechaDocumento = Date.Parse(f(2), CultureInfo.InvariantCulture), .ClaveProveedor = f(3), .NombreProveedor = f(3),
                .ClaveDepartamen = f(4), .NombreDepartame = f(4), .Almacen = f(5), .Factura = f(6),
                .Detalle = New List(Of CLS_DocumentoGeneralDETInfo)}
            ' Each line is "code quantity price" and SubTotal is their product, e.g. "T4-A 10 2"
            ' gives 20; document 401 then totals 20 + 20 = 40, the T4F1 total expected by
            ' inv_AnaliticoCXP.
            For Each l In f(7).Split(";"c)
                Dim v = l.Split(" "c)
                doc.Detalle.Add(New CLS_DocumentoGeneralDETInfo With {.Codigo = v(0), .Cantidad = CDbl(v(1)), .PrecioUnitario = CDbl(v(2)), .SubTotal = CDbl(v(1)) * CDbl(v(2))})
            Next
            ' No tax is added, so GranTotal equals the line sum and the report amounts can be
            ' checked against quantity times price. Traced over the five documents, A ends at 10 -
            ' 6 + 5 = 9, B at 4 - 1 = 3 and C at -2.
            doc.TotalSubTotal = doc.Detalle.Sum(Function(x) x.SubTotal)
            doc.GranTotal = doc.TotalSubTotal
            Call New Inv.BusinessLayer.CLS_DocumentoGeneralBAL().Save(doc)
        Next
        ' The keys are the placeholders a theory row may give as an answer;
        ' ReportShowsTheFiguresOfTheData swaps them for the saved num_doc.
        Dim result As New Dictionary(Of String, String)
        Dim march1 As New Date(2001, 3, 1)
        Dim oc As New Com.EntityObjects.CLS_DocumentoGeneralInfo With {.TipodeDocumento = 2, .Estatus = "N", .FechaDocumento = march1,
            .FechaEntrega = march1, .ClaveProveedor = "T4RFC", .NombreProveedor = "T4 PROVEEDOR", .Detalle = New List(Of Com.EntityObjects.CLS_DocumentoGeneralDETInfo) From {
            New Com.EntityObjects.CLS_DocumentoGeneralDETInfo With {.Codigo = "T4-A", .Cantidad = 8, .PrecioUnitario = 2, .SubTotal = 16},
            New Com.EntityObjects.CLS_DocumentoGeneralDETInfo With {.Codigo = "T4-B", .Cantidad = 2, .PrecioUnitario = 5, .SubTotal = 10}}}
        ' Save's return value is kept as text because the report answers are passed as strings.
        result("{OC}") = CStr(New Com.BusinessLayer.CLS_DocumentoGeneralBAL().Save(oc, conn))
        ' Prioridad "E" is the value inv's COM_ReqEspeciales row asks for in its third answer.
        Dim rc As New Com.EntityObjects.CLS_DocumentoGeneralInfo With {.TipodeDocumento = 5, .Estatus = "N", .Prioridad = "E",
            .FechaDocumento = march1, .FechaEntrega = march1, .ClaveDepartamen = "T4D", .Detalle = New List(Of Com.EntityObjects.CLS_DocumentoGeneralDETInfo) From {
            New Com.EntityObjects.CLS_DocumentoGeneralDETInfo With {.Codigo = "T4-A", .Cantidad = 3}}}
        result("{RC}") = CStr(New Com.BusinessLayer.CLS_DocumentoGeneralBAL().Save(rc, conn))
        ' T4-B is in the count with zero units, while T4-C and T4-D are not in it at all, and
        ' inv_ArtFaltaCapturar is expected to list all three.
        result("{IF}") = CStr(New CLS_InventarioFisicoBAL().Save(New CLS_InventarioFisicoInfo With {.FechaCaptura = march1,
            .Detalle = New List(Of CLS_InventarioFisicoDETInfo) From {New CLS_InventarioFisicoDETInfo With {.Articulo = "T4-A", .Existencia = 9, .Unidades = 9},
                                                                     New CLS_InventarioFisicoDETInfo With {.Articulo = "T4-B", .Existencia = 3, .Unidades = 0}}}))
        Return result
    End Function

    ''' <summary>
    ''' Runs a registered report as the host does (its answers in question order, ';'-separated) and checks the
    ''' named columns of its rows that hold this test's data (a value starting "T4"): "v1:v2|..." row by row.
    ''' </summary>
    <Theory>
    <InlineData("inv_CatalogodeArticulos", "", "CLAVE,EXISTENCIA", "T4-A:9|T4-B:3|T4-C:-2|T4-D:0")>
    <InlineData("inv_CatalogodeArticulosXGrupos", "T4G;C", "CLAVE,DESCRIPCION GRUPO", "T4-A:T4 GRUPO|T4-B:T4 GRUPO|T4-C:T4 GRUPO|T4-D:T4 GRUPO")>
    <InlineData("inv_ArticulosNegativos", "", "CLAVE,EXISTENCIA", "T4-C:-2")>
    <InlineData("inv_FormatoInvFisico", "N", "CLAVE,EXISTENCIA", "T4-A:9|T4-B:3|T4-C:-2")>
    <InlineData("inv_FormatoInventarioFisico", "T4G;C", "CLAVE,EXISTENCIA", "T4-A:9|T4-B:3|T4-C:-2|T4-D:0")>
    <InlineData("inv_ArtFaltaCapturar", "{IF}", "CLAVE", "T4-B|T4-C|T4-D")>
    <InlineData("inv_MaximosYMinimos", "T4G;C", "CLAVE,SITUACION", "T4-A:NORMAL|T4-B:SOBRE MAXIMO|T4-C:BAJO MINIMO|T4-D:BAJO MINIMO")>
    <InlineData("inv_ReposicionStock", "T4G;C", "CLAVE ARTICULO,SOLICITAR", "T4-D:4")>
    <InlineData("inv_ExistenciaFinal", "2001-03-31;T4G;N;N;C", "CLAVE,EXISTENCIA,COSTO PROMEDIO", "T4-A:4:2|T4-B:3:5")>
    <InlineData("inv_Existencia", "2001-04-01;2001-04-30;T4-A;T4-C;N", "CLAVE,TIPO,EXISTENCIA", "T4-A:SALDO INICIAL:4|T4-A:ENTRADA POR COMPRA:9|T4-C:SALDO INICIAL:0|T4-C:SALIDA DIRECTA:-2")>
    <InlineData("inv_ExistenciaEx", "2001-04-01;2001-04-30;T4-A;T4-D;N", "CLAVE,EXISTENCIA INICIAL,ENTRADAS,SALIDAS,EXISTENCIA FINAL", "T4-A:4:5:0:9|T4-B:3:0:0:3|T4-C:0:0:2:-2")>
    <InlineData("inv_ExistenciaXGrupo", "2001-03-01;2001-03-31;T4G;T4G;N;C", "CLAVE,ENTRADAS,SALIDAS,EXISTENCIA FINAL", "T4-A:10:6:4|T4-B:4:1:3")>
    <InlineData("inv_ArticulosLentoMovimiento", "2001-04-30;30;T4G;C;N", "CLAVE,ULTIMO MOVIMIENTO,DIAS SIN MOVIMIENTO", "T4-B:2001-03-12:49")>
    <InlineData("inv_CambioPrecios", "M;2001-03-01;2001-04-30;T4G;C", "CLAVE,PERIODO,PRECIO,PORCENTAJE", "T4-A:2001-03:2:|T4-A:2001-04:3:50|T4-B:2001-03:5:")>
    <InlineData("inv_CostoXDepto", "2001-03-01;2001-03-31;T4D", "DEPARTAMENTO,CANTIDAD,COSTO", "T4D:6:12")>
    <InlineData("inv_CostoArtXDeptoXGrupoDet", "2001-03-01;2001-03-31;T4D;T4G;C;S;N", "CLAVE,DOCUMENTO,CANTIDAD,COSTO", "T4-A:402:6:12")>
    <InlineData("inv_CostoXProveedor", "2001-03-01;2001-04-30;T4RFC;T4G;C;N", "CLAVE,CANTIDAD,COSTO PROMEDIO,IMPORTE", "T4-A:15:2.3333:35|T4-B:4:5:20")>
    <InlineData("inv_EntradaXProveedor", "2001-03-01;2001-04-30;T4RFC", "FACTURA,CLAVE,IMPORTE", "T4F1:T4-A:20|T4F1:T4-B:20|T4F2:T4-A:15")>
    <InlineData("inv_AnaliticoCXP", "2001-03-01;2001-04-30", "FACTURA,TOTAL,VENCIMIENTO", "T4F1:40:2001-04-04|T4F2:15:2001-05-02")>
    <InlineData("inv_EntradasySalidas", "1;2001-03-01;2001-04-30", "DOCUMENTO,CLAVE,CANTIDAD", "401:T4-A:10|401:T4-B:4|404:T4-A:5")>
    <InlineData("inv_EntradasySalidasDoc", "2;402;402", "DOCUMENTO,CLAVE,CANTIDAD", "402:T4-A:6")>
    <InlineData("inv_SalidasXTraspaso", "2001-03-01;2001-03-31;;T4G;C;N", "ALMACEN,CLAVE,CANTIDAD,COSTO", "7:T4-B:1:5")>
    <InlineData("inv_GeneraPolizaEntrada", "2001-03-01;2001-03-31;N;T4USER", "CUENTA,CARGO,ABONO", "T4-115:20:0|T4-116:20:0|T4S:0:40")>
    <InlineData("inv_GeneraPolizaSalida", "2001-03-01;2001-03-31;N;T4USER", "CUENTA,CARGO,ABONO", "T4-GASTO:12:0|T4-115:0:12|:5:0|T4-116:0:5")>
    <InlineData("COM_FormatoOC", "{OC}", "Codigo,Cantidad,SubTotal", "T4-A:8:16|T4-B:2:10")>
    <InlineData("COM_FormatoRC", "{RC}", "Codigo,Medida,Cantidad", "T4-A:PZA:3")>
    <InlineData("COM_OCXFECHA", "2001-03-01;2001-03-31", "Codigo,Cantidad,CantFaltante", "T4-A:8:8|T4-B:2:2")>
    <InlineData("COM_ReqEspeciales", "2001-03-01;2001-03-31;E", "Codigo,Cantidad", "T4-A:3")>
    Public Sub ReportShowsTheFiguresOfTheData(ByVal report As String, ByVal answers As String, ByVal columns As String, ByVal expected As String)
        ' A result of 0 is taken to mean the name is not registered, so the test stops there
        ' rather than running report 0.
        Dim id = New CLS_ReportBAL().GetId(report)
        Assert.NotEqual(0, id)
        Dim params As New ArrayList
        ' An answer that is a placeholder key becomes the folio made by MakeData, e.g. "{OC}"
        ' becomes the purchase order's num_doc. Any other answer, dates included, is passed as the
        ' literal text.
        For Each a In answers.Split(";"c)
            params.Add(If(Folios.ContainsKey(a), Folios(a), a))
        Next
        ' Splitting "" yields one empty string, so without this a report with no questions would
        ' receive one blank answer.
        If answers = "" Then params.Clear()
        Dim rows = New CLS_Report().GetReportData(id, params)
        ' Only rows with some cell, formatted by Cell, starting with "T4" are checked, which
        ' ignores data from other tests. A checked column may still be empty, as the blank account
        ' in the inv_GeneraPolizaSalida row shows, because another cell of that row matches.
        Dim mine = rows.Rows.Cast(Of DataRow).Where(Function(r) r.ItemArray.Any(Function(v) Cell(v).StartsWith("T4")))
        ' Each row becomes its named columns joined by ":" and rows are joined by "|", in the
        ' order the report returns them. With "CLAVE,EXISTENCIA" this gives "T4-A:9|T4-B:3|...",
        ' so a change in row order fails the test as well.
        Assert.Equal(expected, String.Join("|", mine.Select(Function(r) String.Join(":", columns.Split(","c).Select(Function(c) Cell(r(c)))))))
    End Sub

    ''' <summary>The host opens a REPORTE menu option by its report Id: CHK (run before CHKCOM) must not leave one pointing at none.</summary>
    <Fact>
    Public Sub EveryReportMenuOptionOpensARegisteredReport()
        ' The LEFT JOIN leaves r.id NULL exactly for REPORTE options whose option_type_id matches
        ' no row of dbreports, so a count of zero means every such option opens a report.
        Assert.Equal(0L, CLng(ModuleDatabase.Scalar("SELECT COUNT(*) FROM dbmenu m LEFT JOIN dbreports r ON r.id = m.option_type_id " &
                                                    "WHERE m.option_type = 'REPORTE' AND r.id IS NULL")))
    End Sub

    ''' <summary>A date range report proposes the period's last day as its final date, not its first.</summary>
    <Fact>
    Public Sub NoReportProposesThePeriodStartAsItsFinalDate()
        ' The enum is passed as its integer value because environment_variable stores the number;
        ' any @FHAFIN question filled from the period's initial date is counted.
        Assert.Equal(0L, CLng(ModuleDatabase.Scalar("SELECT COUNT(*) FROM dbreport_questions WHERE filter_name = '@FHAFIN' AND environment_variable = @p0",
                                                    CInt(LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo.eEnvironmentVariable.PeriodoFechaInicial))))
    End Sub

    ''' <summary>
    ''' Normalises cell values so expectations are culture-independent: dates as yyyy-MM-dd, and
    ''' numbers with at most four decimals and no trailing zeros, so 35 / 15 prints as 2.3333 and
    ''' 2.0 as 2. DBNull becomes "".
    ''' </summary>
    Private Shared Function Cell(ByVal v As Object) As String
        If TypeOf v Is Date Then Return CDate(v).ToString("yyyy-MM-dd")
        If TypeOf v Is Decimal OrElse TypeOf v Is Double OrElse TypeOf v Is Long OrElse TypeOf v Is Integer Then Return CDec(v).ToString("0.####", CultureInfo.InvariantCulture)
        Return If(IsDBNull(v), "", CStr(v))
    End Function

    ''' <summary>SENDMAIL: one mail through the SMTP server of the client configuration, with BODY (not the sender) as its body.</summary>
    <Fact>
    Public Sub SendMailSendsOneMailThroughTheConfiguredServer()
        ' Port 0 lets the system choose a free port, which is read back from the bound endpoint.
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        Dim port = CType(listener.LocalEndpoint, IPEndPoint).Port
        Call New LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer.CLS_ClientConfiguration().GetConfig()
        ' The INSERT adds a row only when the table is empty, so the UPDATE always has a row to
        ' point at the local listener. Login and SSL are cleared because Receive speaks plain SMTP
        ' with no TLS.
        ModuleDatabase.Table("INSERT INTO dbclient_config (smtp_server) SELECT NULL FROM DUAL WHERE NOT EXISTS (SELECT 1 FROM dbclient_config); " &
                             "UPDATE dbclient_config SET smtp_server = @p0, smtp_port = @p1, smtp_login = NULL, smtp_ssl = 0", "127.0.0.1", port)
        ' Receive must already be running before SENDMAIL, since the client waits for the greeting
        ' and every reply; calling it on this thread would block on AcceptTcpClient.
        Dim session = Task.Run(Function() Receive(listener))
        ModuleDatabase.RunOption("SENDMAIL", "almacen@t4.test", "Almacen T4", "compras@t4.test", "Aviso T4", "Cuerpo del aviso")
        ' Blocks until the session ends with QUIT or the client closing the connection. The
        ' listener is stopped only afterwards.
        Dim mail = session.Result
        listener.Stop()
        Assert.Contains("MAIL FROM:<almacen@t4.test>", mail)
        Assert.Contains("RCPT TO:<compras@t4.test>", mail)
        Assert.Contains("Subject: Aviso T4", mail)
        ' The message headers end at the first blank line after DATA, so the text from there on
        ' holds the body only. This excludes the From and Subject headers, letting the sender
        ' check look at the body alone.
        Dim body = mail.Substring(mail.IndexOf(vbCrLf & vbCrLf, mail.IndexOf("DATA")))
        Assert.Contains("Cuerpo del aviso", body)
        Assert.DoesNotContain("almacen@t4.test", body)
    End Sub

    ' A minimal SMTP server for one session: answers every command, returns what the client sent.
    Private Shared Function Receive(ByVal listener As TcpListener) As String
        Using client = listener.AcceptTcpClient(), stream = client.GetStream(), reader As New StreamReader(stream), writer As New StreamWriter(stream)
            ' Each reply must reach the client at once, or it would wait for the greeting forever.
            ' SMTP also requires CRLF line endings.
            writer.AutoFlush = True
            writer.NewLine = vbCrLf
            Dim sent As New Text.StringBuilder
            ' An SMTP client sends nothing until it reads the 220 greeting.
            writer.WriteLine("220 t4")
            Dim inData = False
            Do
                Dim line = reader.ReadLine()
                If line Is Nothing Then Exit Do
                sent.Append(line).Append(vbCrLf)
                ' Inside DATA the message lines are recorded but not answered. Only the lone "."
                ' that ends the message gets a 250 reply.
                If inData Then
                    If line = "." Then inData = False : writer.WriteLine("250 ok")
                ElseIf line.StartsWith("DATA") Then
                    inData = True : writer.WriteLine("354 go")
                ElseIf line.StartsWith("QUIT") Then
                    ' After 221 the loop ends and the Using block closes the connection; a Nothing
                    ' from ReadLine ends it the same way when the client hangs up first.
                    writer.WriteLine("221 bye") : Exit Do
                Else
                    writer.WriteLine("250 ok")
                End If
            Loop
            ' The transcript holds every command and message line the client sent, and the test
            ' asserts on it.
            Return sent.ToString
        End Using
    End Function
End Class

' Stand-in for the eProduct and eSupplier default books of LORVAVEX.MINETRA.CoreFoundation.eBook (DefaultBooks
' CLS_ProductBAL / CLS_ProductInfo / CLS_SupplierBAL / CLS_SupplierInfo) of the maker's framework (not available here):
' only the members the project calls.
Imports System.Globalization
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports LORVAVEX.PROCNASA.DataAccess

Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks

    ''' <summary>A product of the eProduct book (columns in schema.md).</summary>
    Public Class CLS_ProductInfo
        Public Property Id As Long
        Public Property Code As String = ""
        Public Property Description As String = ""
        Public Property LongDescription As String = ""
        Public Property CategoryId As Double
        Public Property UnitPrice As Double
        ''' <summary>IVA percentage (column Impuesto).</summary>
        Public Property Tax As Decimal
        ''' <summary>IEPS percentage (column IEPS).</summary>
        Public Property IEPS As Double
        Public Property CurrencyId As Double
        Public Property ProductCode As String = ""
        Public Property Unit As String = ""
        Public Property AccountKey As String = ""
        Public Property MinQuantity As Double
        Public Property MaxQuantity As Double
        Public Property Group1 As String = ""
        Public Property Group2 As String = ""
        ''' <summary>Stock in units (Exis_TeorU).</summary>
        Public Property QuantityStock As Double
        ''' <summary>Stock value at cost (Exis_TeorC).</summary>
        Public Property MonetaryStock As Decimal
        ''' <summary>Last entry price (Ult_Prec).</summary>
        Public Property LastEntryPrice As Double
        ''' <summary>Last exit price (Ult_Prsa).</summary>
        Public Property LastExitPrice As Double
    End Class

    ''' <summary>A supplier of the eSupplier book.</summary>
    Public Class CLS_SupplierInfo
        Public Property Id As Integer
        Public Property RFC As String = ""
        Public Property RazonSocial As String = ""
        Public Property NombreComercial As String = ""
    End Class

End Namespace

Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks

    ''' <summary>The framework's product book (eProduct).</summary>
    Public Class CLS_ProductBAL
        Public Const BookName As String = "eProduct"

        Public Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
            Return FrameworkBooks.BookStruct(AssemblyName, BookName, "Productos", FrameworkBooks.Collection(
                FrameworkBooks.Fld("Clave", "TEXTO", "Clave", 5), FrameworkBooks.Fld("Descripcion", "TEXTO", "Descripción", 10, 255),
                FrameworkBooks.Fld("DescripcionLarga", "TEXTO", "Descripción larga", 15, 1000), FrameworkBooks.Fld("IdCategoria", "NUMERO", "Categoría", 20),
                FrameworkBooks.Fld("ValorUnitario", "NUMERO", "Valor unitario", 25), FrameworkBooks.Fld("Impuesto", "NUMERO", "Porcentaje IVA", 30, 50, "0"),
                FrameworkBooks.Fld("IdMoneda", "NUMERO", "Moneda", 35), FrameworkBooks.Fld("CodigoProducto", "TEXTO", "Código de producto", 40),
                FrameworkBooks.Fld("Medida", "TEXTO", "Unidad", 45), FrameworkBooks.Fld("CveCtaContable", "TEXTO", "Cuenta contable", 50),
                FrameworkBooks.Fld("Empaque", "TEXTO", "Empaque", 55), FrameworkBooks.Fld("Agrupacion1", "TEXTO", "Grupo", 60), FrameworkBooks.Fld("Agrupacion2", "TEXTO", "Agrupación 2", 65),
                FrameworkBooks.Fld("CanEmp", "NUMERO", "Cantidad por empaque", 70), FrameworkBooks.Fld("CanUM", "NUMERO", "Cantidad por unidad", 75),
                FrameworkBooks.Fld("CantidadMinima", "NUMERO", "Cantidad mínima", 80), FrameworkBooks.Fld("CantidadMaxima", "NUMERO", "Cantidad máxima", 85),
                FrameworkBooks.Fld("PrecioDeVenta2", "NUMERO", "Precio de venta 2", 90), FrameworkBooks.Fld("PrecioDeVenta3", "NUMERO", "Precio de venta 3", 95),
                FrameworkBooks.Fld("PrecioDeVenta4", "NUMERO", "Precio de venta 4", 100), FrameworkBooks.Fld("Peso", "NUMERO", "Peso", 105),
                FrameworkBooks.Fld("Impuestos", "NUMERO", "Impuestos", 110), FrameworkBooks.Fld("Impuestos_multid", "TEXTO", "Impuestos múltiples", 115),
                FrameworkBooks.Fld("Exis_TeorC", "NUMERO", "Existencia en costo", 120, 50, "0"), FrameworkBooks.Fld("Exis_TeorU", "NUMERO", "Existencia en unidades", 125, 50, "0"),
                FrameworkBooks.Fld("Ult_Prec", "NUMERO", "Último precio de entrada", 130, 50, "0"), FrameworkBooks.Fld("fha_ent", "FECHA", "Fecha última entrada", 135),
                FrameworkBooks.Fld("Ult_Prsa", "NUMERO", "Último precio de salida", 140, 50, "0"), FrameworkBooks.Fld("fhaSal", "FECHA", "Fecha última salida", 145),
                FrameworkBooks.Fld("PrecioMinimo", "NUMERO", "Precio mínimo", 150), FrameworkBooks.Fld("PrecioMaximo", "NUMERO", "Precio máximo", 155),
                FrameworkBooks.Fld("IEPS", "NUMERO", "Porcentaje IEPS", 160, 50, "0"), FrameworkBooks.Fld("AfectaExistencia", "TEXTO", "Afecta existencia", 165, 1, "S"),
                FrameworkBooks.Fld("CveDeptoContable", "TEXTO", "Departamento contable", 170)))
        End Function

        ''' <summary>The product with that num_doc; an empty product when there is none.</summary>
        Public Function GetEntityObject(ByVal Id As Integer) As CLS_ProductInfo
            Dim l As List(Of CLS_ProductInfo) = Read("num_doc = @id", BookEngine.P("@id", Id))
            Return If(l.Count > 0, l(0), New CLS_ProductInfo)
        End Function

        ''' <summary>Products whose set properties (Id, Code, Description) match; all products for an empty criteria.</summary>
        Public Function FindBy(ByVal Criteria As CLS_ProductInfo) As List(Of CLS_ProductInfo)
            Dim where As New List(Of String) From {"num_doc > 0"}
            Dim prm As New Dictionary(Of String, Object)
            If Criteria IsNot Nothing Then
                If Criteria.Id > 0 Then where.Add("num_doc = @id") : prm("@id") = Criteria.Id
                If Not String.IsNullOrEmpty(Criteria.Code) Then where.Add("Clave = @c") : prm("@c") = Criteria.Code
                If Not String.IsNullOrEmpty(Criteria.Description) Then where.Add("Descripcion = @d") : prm("@d") = Criteria.Description
            End If
            Return Read(String.Join(" AND ", where), prm)
        End Function

        Private Function Read(ByVal Where As String, ByVal Parameters As Dictionary(Of String, Object)) As List(Of CLS_ProductInfo)
            Dim cs As String = BookEngine.DefaultConn(Nothing)
            Dim table As String = Functions.GetHeaderTableName(BookName, cs)
            Dim result As New List(Of CLS_ProductInfo)
            If String.IsNullOrEmpty(table) Then Return result
            Dim dt As DataTable = SqlHelper.ExecuteDatatable(String.Format("SELECT * FROM {0} WHERE {1} ORDER BY num_doc", BookEngine.Quote(table), Where), cs, Parameters)
            For Each r As DataRow In dt.Rows
                Dim S = Function(c As String) If(IsDBNull(r(c)), "", Convert.ToString(r(c), CultureInfo.InvariantCulture))
                Dim N = Function(c As String) If(IsDBNull(r(c)), 0D, Convert.ToDecimal(r(c), CultureInfo.InvariantCulture))
                result.Add(New CLS_ProductInfo With {
                    .Id = Convert.ToInt64(r("num_doc")), .Code = S("Clave"), .Description = S("Descripcion"), .LongDescription = S("DescripcionLarga"),
                    .CategoryId = N("IdCategoria"), .UnitPrice = N("ValorUnitario"), .Tax = N("Impuesto"), .IEPS = N("IEPS"),
                    .CurrencyId = N("IdMoneda"), .ProductCode = S("CodigoProducto"), .Unit = S("Medida"), .AccountKey = S("CveCtaContable"),
                    .MinQuantity = N("CantidadMinima"), .MaxQuantity = N("CantidadMaxima"), .Group1 = S("Agrupacion1"), .Group2 = S("Agrupacion2"),
                    .QuantityStock = N("Exis_TeorU"), .MonetaryStock = N("Exis_TeorC"), .LastEntryPrice = N("Ult_Prec"), .LastExitPrice = N("Ult_Prsa")})
            Next
            Return result
        End Function
    End Class

    ''' <summary>The framework's supplier book (eSupplier).</summary>
    Public Class CLS_SupplierBAL
        Public Const BookName As String = "eSupplier"
        Public Const IntegradorName As String = "Integrador-eSupplier"

        Public Property ConnectionString As String

        ''' <summary>Inserts (Id = 0) or updates the supplier; returns its Id (num_doc).</summary>
        Public Function Save(ByVal Supplier As CLS_SupplierInfo) As Integer
            If Supplier Is Nothing Then Throw New Exception("CLS_SupplierBAL.Save: no recibí el proveedor.")
            Dim fields As New List(Of CLS_FieldValues) From {
                New CLS_FieldValues("RFC", Supplier.RFC), New CLS_FieldValues("RazonSocial", Supplier.RazonSocial),
                New CLS_FieldValues("NombreComercial", Supplier.NombreComercial)}
            If Supplier.Id = 0 Then
                Supplier.Id = Functions.InsertinBook(BookName, fields, Nothing, ConnectionString)
            Else
                Functions.UpdateinBook(BookName, fields, Nothing, Supplier.Id, ConnectionString)
            End If
            Return Supplier.Id
        End Function

        ''' <summary>The supplier integrator (Clave "Integrador-eSupplier"), created over the eSupplier book when missing.</summary>
        Public Function GetOrCreateDefaultIntegrador() As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_IntegradorConfigInfo
            Dim bal As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_IntegradorConfigBAL
            Dim info = bal.GetEntityObject(IntegradorName)
            If info IsNot Nothing AndAlso info.Id > 0 Then Return info
            Dim bookId As Integer = New CLS_Book().GetId(BookName)
            If bookId <= 0 Then Return Nothing
            If info Is Nothing Then info = New LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_IntegradorConfigInfo
            info.Clave = IntegradorName
            info.Nombre = "Integrador Proveedores"
            info.Descripcion = "Integrador default del sistema para ver los Proveedores."
            info.BookId = bookId
            info.Id = bal.Save(info)
            Return info
        End Function
    End Class

End Namespace

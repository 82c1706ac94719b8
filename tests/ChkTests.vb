''' <summary>CHK and CHKCOM build the module's books, procedures and registrations.</summary>
<Collection("Module")>
Public Class ChkTests
    ''' <summary>
    ''' The xUnit fixture shared by the "Module" collection. These tests only read the messages and
    ''' counts it recorded, so CHK and CHKCOM are not run here.
    ''' </summary>
    Private ReadOnly Db As ModuleDatabase

    Public Sub New(ByVal db As ModuleDatabase)
        Me.Db = db
    End Sub

    <Fact>
    Public Sub ChkBuildsTheInventoryBooksAndSaysSo()
        Assert.Contains("Proceso de verificación terminado correctamente.", Db.ChkMessages)
        Assert.NotNull(ModuleDatabase.Scalar("SELECT cve_bloq FROM dbconf_bloq WHERE des_bloq = 'INV_Almacenes'"))
        Assert.NotNull(ModuleDatabase.Scalar("SELECT COUNT(*) FROM INV_DocumentoGeneralENC"))
    End Sub

    <Fact>
    Public Sub ChkComBuildsThePurchaseBooksAndSaysSo()
        Assert.Contains("Proceso de verificación terminado correctamente.", Db.ChkComMessages)
        Assert.NotNull(ModuleDatabase.Scalar("SELECT cve_bloq FROM dbconf_bloq WHERE des_bloq = 'COM_DocumentoGeneral'"))
    End Sub

    <Fact>
    Public Sub SecondChkAddsNoDuplicates()
        ' The repeated run must end with the success message twice, and the registrations counted
        ' before and after it must be equal, so running it again adds nothing.
        Assert.Equal(2, Db.SecondRunMessages.FindAll(Function(m) m = "Proceso de verificación terminado correctamente.").Count)
        Assert.Equal(Db.Registered, Db.RegisteredAgain)
    End Sub
End Class

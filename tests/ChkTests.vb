''' <summary>Jobs 1 and 2: CHK and CHKCOM build the module's books, procedures and registrations.</summary>
<Collection("Module")>
Public Class ChkTests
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
        Const counts = "SELECT CONCAT_WS(',', (SELECT COUNT(*) FROM dbconf_bloq), (SELECT COUNT(*) FROM dbtemplate_fields), " &
            "(SELECT COUNT(*) FROM dbmenu), (SELECT COUNT(*) FROM dbribbon), (SELECT COUNT(*) FROM dbreports), (SELECT COUNT(*) FROM dbsubsets), " &
            "(SELECT COUNT(*) FROM dbtab_est), (SELECT COUNT(*) FROM dbalertas), (SELECT COUNT(*) FROM dbtemplate_filters), (SELECT COUNT(*) FROM INV_DepartamentosENC))"
        Dim before = ModuleDatabase.Scalar(counts)
        Assert.Contains("Proceso de verificación terminado correctamente.", ModuleDatabase.RunOption("CHK"))
        Assert.Contains("Proceso de verificación terminado correctamente.", ModuleDatabase.RunOption("CHKCOM"))
        Assert.Equal(before, ModuleDatabase.Scalar(counts))
    End Sub
End Class

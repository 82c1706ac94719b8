Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.PROCNASA.GLOBAL
Imports LORVAVEX.MINETRA.Satelites.InventCore.EntityObjects

Namespace InventCore.DataLayer
''' <summary>
''' Maps one configuration record of the book named by BookName between the database and
''' CLS_ConfigGeneralInfo. Reads build SQL against the header table and unpack the first returned
''' row. Writes hand a list of column, value and type triples to Functions.InsertInBook or
''' Functions.UpdateInBook. Every reader, Insert and Update comes in pairs: one overload uses
''' CONFIG.SystemConnectionString and the other takes ConnString from the caller. The same column
''' list is repeated in all four readers and all four writers, so a new column has to be added to
''' all eight methods to round-trip.
''' </summary>
Public Class CLS_ConfigGeneralDAL

#Region "Public const"
    'Provee de los valores de tipo modCore para identificar función, tabla y plantilla de impresión
    Public Const BookName As String = "INV_Config_General"

    'Provee de los valores de tipo String para identificar tabla, reporte, etc.
    Public Const HeaderTableName As String = "INV_Config_GeneralENC"

    Public Const DetailTableName As String = "INV_Config_GeneralDET"

    ''' <summary>
    ''' Built at compile time by concatenation, so it reads "Binding-INV_Config_General", and
    ''' renaming BookName changes it as well.
    ''' </summary>
    Public Const BindingName As String = "Binding-" & BookName

    ''' <summary>
    ''' Likewise resolves to "SubSet-INV_Config_General".
    ''' </summary>
    Public Const SubSetName As String = "SubSet-" & BookName

#End Region

#Region "Select"
    ''' <summary>
    ''' Loads the record whose num_doc equals Num_Doc, using the system connection. When no row
    ''' matches, or the table comes back as Nothing, the newly constructed entity is returned
    ''' untouched rather than Nothing. Callers must therefore judge a missing record by its
    ''' contents, not by a null check.
    ''' </summary>
    Public Function GetEntityObject(ByVal Num_Doc As Integer) As CLS_ConfigGeneralInfo
        Try
            ' This local shadows the class constant of the same name. The physical table comes
            ' from Functions.GetHeaderTableName for BookName, so editing the HeaderTableName
            ' constant does not change what is queried here.
            Dim HeaderTableName As String = Functions.GetHeaderTableName(BookName, CONFIG.SystemConnectionString)
            ' The integer is formatted straight into the statement, so Num_Doc = 5 gives "Select *
            ' from <table> where num_doc = 5". Every column named in the mapping below must exist
            ' in that table, or the Item lookup throws and the catch block wraps the error.
            Dim SQLString As String = String.Format("Select * from {0} where num_doc = {1}", HeaderTableName, Num_Doc)

            ' SqlHelper.ExecuteDatatable takes the SQL text first and the connection string
            ' second, and a Nothing result is tolerated by the check below.
            Dim MyTable As DataTable = SqlHelper.ExecuteDatatable(SQLString, CONFIG.SystemConnectionString)
            Dim MyEntityObject As New CLS_ConfigGeneralInfo
            ' The AndAlso short-circuit keeps Rows from being touched when the table is Nothing,
            ' and an empty result skips the mapping entirely.
            If Not MyTable Is Nothing AndAlso MyTable.Rows.Count > 0 Then
                'Se desenvuelve un registro del DataTable en el EntityObject
                With MyEntityObject
                    ' Only row 0 is read. IIf always evaluates both branches and returns Object,
                    ' so each value is converted to the property's type on assignment, and a null
                    ' Num_Doc gives Id = 0.
                    .Id = IIf(IsDBNull(MyTable.Rows(0).Item("Num_Doc")), 0, MyTable.Rows(0).Item("Num_Doc"))
                    .NomEmpresa = IIf(IsDBNull(MyTable.Rows(0).Item("NomEmpresa")), "", MyTable.Rows(0).Item("NomEmpresa"))
                    .ProvAjuste = IIf(IsDBNull(MyTable.Rows(0).Item("ProvAjuste")), "", MyTable.Rows(0).Item("ProvAjuste"))
                    .DeptoAjustes = IIf(IsDBNull(MyTable.Rows(0).Item("DeptoAjustes")), "", MyTable.Rows(0).Item("DeptoAjustes"))
                    .ID_EC = IIf(IsDBNull(MyTable.Rows(0).Item("ID_EC")), "", MyTable.Rows(0).Item("ID_EC"))
                    .ID_ED = IIf(IsDBNull(MyTable.Rows(0).Item("ID_ED")), "", MyTable.Rows(0).Item("ID_ED"))
                    .ID_EDI = IIf(IsDBNull(MyTable.Rows(0).Item("ID_EDI")), "", MyTable.Rows(0).Item("ID_EDI"))
                    .ID_EA = IIf(IsDBNull(MyTable.Rows(0).Item("ID_EA")), "", MyTable.Rows(0).Item("ID_EA"))
                    .ID_SC = IIf(IsDBNull(MyTable.Rows(0).Item("ID_SC")), "", MyTable.Rows(0).Item("ID_SC"))
                    .ID_SD = IIf(IsDBNull(MyTable.Rows(0).Item("ID_SD")), "", MyTable.Rows(0).Item("ID_SD"))
                    .ID_SA = IIf(IsDBNull(MyTable.Rows(0).Item("ID_SA")), "", MyTable.Rows(0).Item("ID_SA"))
                    .ID_ST = IIf(IsDBNull(MyTable.Rows(0).Item("ID_ST")), "", MyTable.Rows(0).Item("ID_ST"))
                    ' PorcTolerancia, like every other non-key column except fhaSistema, falls
                    ' back to an empty string when null. How that "" is converted is decided by
                    ' the property's type in CLS_ConfigGeneralInfo.
                    .PorcTolerancia = IIf(IsDBNull(MyTable.Rows(0).Item("PorcTolerancia")), "", MyTable.Rows(0).Item("PorcTolerancia"))
                    .TipoAlmacen = IIf(IsDBNull(MyTable.Rows(0).Item("TipoAlmacen")), "", MyTable.Rows(0).Item("TipoAlmacen"))
                    .NombreProveedor = IIf(IsDBNull(MyTable.Rows(0).Item("NombreProveedor")), "", MyTable.Rows(0).Item("NombreProveedor"))
                    .NombreDepto = IIf(IsDBNull(MyTable.Rows(0).Item("NombreDepto")), "", MyTable.Rows(0).Item("NombreDepto"))
                    ' A null date is replaced by Now, the local clock at the moment of reading.
                    ' Two reads of the same null row therefore give different values, and a later
                    ' Update of the same entity writes that time back to the column.
                    .fhaSistema = IIf(IsDBNull(MyTable.Rows(0).Item("fhaSistema")), Now, MyTable.Rows(0).Item("fhaSistema"))
                    .NombreAlmacen = IIf(IsDBNull(MyTable.Rows(0).Item("NombreAlmacen")), "", MyTable.Rows(0).Item("NombreAlmacen"))
                    .CCtIvaAcre = IIf(IsDBNull(MyTable.Rows(0).Item("CCtIvaAcre")), "", MyTable.Rows(0).Item("CCtIvaAcre"))
                    .CCRetIVA = IIf(IsDBNull(MyTable.Rows(0).Item("CCRetIVA")), "", MyTable.Rows(0).Item("CCRetIVA"))
                    .CCRetISR = IIf(IsDBNull(MyTable.Rows(0).Item("CCRetISR")), "", MyTable.Rows(0).Item("CCRetISR"))
                    .CCRetFlete = IIf(IsDBNull(MyTable.Rows(0).Item("CCRetFlete")), "", MyTable.Rows(0).Item("CCRetFlete"))
                    .CCRetIVAxArr = IIf(IsDBNull(MyTable.Rows(0).Item("CCRetIVAxArr")), "", MyTable.Rows(0).Item("CCRetIVAxArr"))
                    .CCRetISRxArr = IIf(IsDBNull(MyTable.Rows(0).Item("CCRetISRxArr")), "", MyTable.Rows(0).Item("CCRetISRxArr"))
                    .CDBalance = IIf(IsDBNull(MyTable.Rows(0).Item("CDBalance")), "", MyTable.Rows(0).Item("CDBalance"))
                    .TopeDePrecios = IIf(IsDBNull(MyTable.Rows(0).Item("TopeDePrecios")), "", MyTable.Rows(0).Item("TopeDePrecios"))
                    .CCIEPS = IIf(IsDBNull(MyTable.Rows(0).Item("CCIEPS")), "", MyTable.Rows(0).Item("CCIEPS"))
                    .CCTraspaso = IIf(IsDBNull(MyTable.Rows(0).Item("CCTraspaso")), "", MyTable.Rows(0).Item("CCTraspaso"))
                    .ID_ET = IIf(IsDBNull(MyTable.Rows(0).Item("ID_ET")), "", MyTable.Rows(0).Item("ID_ET"))
                    .IdProyectoCompras = IIf(IsDBNull(MyTable.Rows(0).Item("IdProyectoCompras")), "", MyTable.Rows(0).Item("IdProyectoCompras"))
                End With
            End If
            ' Reached with either a filled entity or a default one, and each call returns its own
            ' new instance.
            Return MyEntityObject

        Catch ex As Exception
            ' Any failure, including a missing column or a database error, is echoed to the
            ' console and then rethrown as a plain Exception that carries only this prefixed
            ' message. The prefix is identical in all four readers, so the text alone does not
            ' tell which overload failed.
            Dim lMessage As String = String.Format("CLS_ConfigGeneralInfo.GetEntityObject: {0}", ex.Message)
            Console.WriteLine(lMessage)
            Throw New Exception(lMessage)
        End Try
    End Function

    ''' <summary>
    ''' Loads the first row whose num_doc is positive and that also satisfies Filtro, a SQL boolean
    ''' expression appended as is. For example, Filtro "TipoAlmacen = 'A'" produces "Select * from
    ''' &lt;table&gt; where num_doc &gt; 0 and TipoAlmacen = 'A'". There is no ORDER BY, so when
    ''' several rows match, which one comes first is up to the database.
    ''' </summary>
    Public Function GetEntityObject(ByVal Filtro As String) As CLS_ConfigGeneralInfo
        Try
            Dim HeaderTableName As String = Functions.GetHeaderTableName(BookName, CONFIG.SystemConnectionString)
            ' The literal "0" is formatted in, so rows with num_doc of zero or below are never
            ' returned by this overload. An empty Filtro leaves a trailing "and" that the database
            ' cannot parse, and that error surfaces through the catch block as a wrapped
            ' exception.
            Dim SQLString As String = String.Format("Select * from {0} where num_doc > {1} and {2}", HeaderTableName, "0", Filtro)

            Dim MyTable As DataTable = SqlHelper.ExecuteDatatable(SQLString, CONFIG.SystemConnectionString)
            Dim MyEntityObject As New CLS_ConfigGeneralInfo
            If Not MyTable Is Nothing AndAlso MyTable.Rows.Count > 0 Then
                'Se desenvuelve un registro del DataTable en el EntityObject
                With MyEntityObject
                    ' Uses the same mapping and null fallbacks as the Num_Doc overload, and a
                    ' change to one copy must be repeated in the other three.
                    .Id = IIf(IsDBNull(MyTable.Rows(0).Item("Num_Doc")), 0, MyTable.Rows(0).Item("Num_Doc"))
                    .NomEmpresa = IIf(IsDBNull(MyTable.Rows(0).Item("NomEmpresa")), "", MyTable.Rows(0).Item("NomEmpresa"))
                    .ProvAjuste = IIf(IsDBNull(MyTable.Rows(0).Item("ProvAjuste")), "", MyTable.Rows(0).Item("ProvAjuste"))
                    .DeptoAjustes = IIf(IsDBNull(MyTable.Rows(0).Item("DeptoAjustes")), "", MyTable.Rows(0).Item("DeptoAjustes"))
                    .ID_EC = IIf(IsDBNull(MyTable.Rows(0).Item("ID_EC")), "", MyTable.Rows(0).Item("ID_EC"))
                    .ID_ED = IIf(IsDBNull(MyTable.Rows(0).Item("ID_ED")), "", MyTable.Rows(0).Item("ID_ED"))
                    .ID_EDI = IIf(IsDBNull(MyTable.Rows(0).Item("ID_EDI")), "", MyTable.Rows(0).Item("ID_EDI"))
                    .ID_EA = IIf(IsDBNull(MyTable.Rows(0).Item("ID_EA")), "", MyTable.Rows(0).Item("ID_EA"))
                    .ID_SC = IIf(IsDBNull(MyTable.Rows(0).Item("ID_SC")), "", MyTable.Rows(0).Item("ID_SC"))
                    .ID_SD = IIf(IsDBNull(MyTable.Rows(0).Item("ID_SD")), "", MyTable.Rows(0).Item("ID_SD"))
                    .ID_SA = IIf(IsDBNull(MyTable.Rows(0).Item("ID_SA")), "", MyTable.Rows(0).Item("ID_SA"))
                    .ID_ST = IIf(IsDBNull(MyTable.Rows(0).Item("ID_ST")), "", MyTable.Rows(0).Item("ID_ST"))
                    .PorcTolerancia = IIf(IsDBNull(MyTable.Rows(0).Item("PorcTolerancia")), "", MyTable.Rows(0).Item("PorcTolerancia"))
                    .TipoAlmacen = IIf(IsDBNull(MyTable.Rows(0).Item("TipoAlmacen")), "", MyTable.Rows(0).Item("TipoAlmacen"))
                    .NombreProveedor = IIf(IsDBNull(MyTable.Rows(0).Item("NombreProveedor")), "", MyTable.Rows(0).Item("NombreProveedor"))
                    .NombreDepto = IIf(IsDBNull(MyTable.Rows(0).Item("NombreDepto")), "", MyTable.Rows(0).Item("NombreDepto"))
                    .fhaSistema = IIf(IsDBNull(MyTable.Rows(0).Item("fhaSistema")), Now, MyTable.Rows(0).Item("fhaSistema"))
                    .NombreAlmacen = IIf(IsDBNull(MyTable.Rows(0).Item("NombreAlmacen")), "", MyTable.Rows(0).Item("NombreAlmacen"))
                    .CCtIvaAcre = IIf(IsDBNull(MyTable.Rows(0).Item("CCtIvaAcre")), "", MyTable.Rows(0).Item("CCtIvaAcre"))
                    .CCRetIVA = IIf(IsDBNull(MyTable.Rows(0).Item("CCRetIVA")), "", MyTable.Rows(0).Item("CCRetIVA"))
                    .CCRetISR = IIf(IsDBNull(MyTable.Rows(0).Item("CCRetISR")), "", MyTable.Rows(0).Item("CCRetISR"))
                    .CCRetFlete = IIf(IsDBNull(MyTable.Rows(0).Item("CCRetFlete")), "", MyTable.Rows(0).Item("CCRetFlete"))
                    .CCRetIVAxArr = IIf(IsDBNull(MyTable.Rows(0).Item("CCRetIVAxArr")), "", MyTable.Rows(0).Item("CCRetIVAxArr"))
                    .CCRetISRxArr = IIf(IsDBNull(MyTable.Rows(0).Item("CCRetISRxArr")), "", MyTable.Rows(0).Item("CCRetISRxArr"))
                    .CDBalance = IIf(IsDBNull(MyTable.Rows(0).Item("CDBalance")), "", MyTable.Rows(0).Item("CDBalance"))
                    .TopeDePrecios = IIf(IsDBNull(MyTable.Rows(0).Item("TopeDePrecios")), "", MyTable.Rows(0).Item("TopeDePrecios"))
                    .CCIEPS = IIf(IsDBNull(MyTable.Rows(0).Item("CCIEPS")), "", MyTable.Rows(0).Item("CCIEPS"))
                    .CCTraspaso = IIf(IsDBNull(MyTable.Rows(0).Item("CCTraspaso")), "", MyTable.Rows(0).Item("CCTraspaso"))
                    .ID_ET = IIf(IsDBNull(MyTable.Rows(0).Item("ID_ET")), "", MyTable.Rows(0).Item("ID_ET"))
                    .IdProyectoCompras = IIf(IsDBNull(MyTable.Rows(0).Item("IdProyectoCompras")), "", MyTable.Rows(0).Item("IdProyectoCompras"))
                End With
            End If
            ' As with the other reader, a filter that matches nothing yields a default entity
            ' rather than Nothing.
            Return MyEntityObject

        Catch ex As Exception
            Dim lMessage As String = String.Format("CLS_ConfigGeneralInfo.GetEntityObject: {0}", ex.Message)
            Console.WriteLine(lMessage)
            Throw New Exception(lMessage)
        End Try
    End Function

    ''' <summary>
    ''' Identical to the first overload except that both the table-name lookup and the query run
    ''' against ConnString. This lets the caller read the configuration from a database other than
    ''' the system one.
    ''' </summary>
    Public Function GetEntityObject(ByVal Num_Doc As Integer, ByVal ConnString As String) As CLS_ConfigGeneralInfo
        Try
            ' The lookup also uses ConnString, so the table name is resolved in the same database
            ' the query runs against.
            Dim HeaderTableName As String = Functions.GetHeaderTableName(BookName, ConnString)
            Dim SQLString As String = String.Format("Select * from {0} where num_doc = {1}", HeaderTableName, Num_Doc)

            Dim MyTable As DataTable = SqlHelper.ExecuteDatatable(SQLString, ConnString)
            Dim MyEntityObject As New CLS_ConfigGeneralInfo
            If Not MyTable Is Nothing AndAlso MyTable.Rows.Count > 0 Then
                'Se desenvuelve un registro del DataTable en el EntityObject
                With MyEntityObject
                    .Id = IIf(IsDBNull(MyTable.Rows(0).Item("Num_Doc")), 0, MyTable.Rows(0).Item("Num_Doc"))
                    .NomEmpresa = IIf(IsDBNull(MyTable.Rows(0).Item("NomEmpresa")), "", MyTable.Rows(0).Item("NomEmpresa"))
                    .ProvAjuste = IIf(IsDBNull(MyTable.Rows(0).Item("ProvAjuste")), "", MyTable.Rows(0).Item("ProvAjuste"))
                    .DeptoAjustes = IIf(IsDBNull(MyTable.Rows(0).Item("DeptoAjustes")), "", MyTable.Rows(0).Item("DeptoAjustes"))
                    .ID_EC = IIf(IsDBNull(MyTable.Rows(0).Item("ID_EC")), "", MyTable.Rows(0).Item("ID_EC"))
                    .ID_ED = IIf(IsDBNull(MyTable.Rows(0).Item("ID_ED")), "", MyTable.Rows(0).Item("ID_ED"))
                    .ID_EDI = IIf(IsDBNull(MyTable.Rows(0).Item("ID_EDI")), "", MyTable.Rows(0).Item("ID_EDI"))
                    .ID_EA = IIf(IsDBNull(MyTable.Rows(0).Item("ID_EA")), "", MyTable.Rows(0).Item("ID_EA"))
                    .ID_SC = IIf(IsDBNull(MyTable.Rows(0).Item("ID_SC")), "", MyTable.Rows(0).Item("ID_SC"))
                    .ID_SD = IIf(IsDBNull(MyTable.Rows(0).Item("ID_SD")), "", MyTable.Rows(0).Item("ID_SD"))
                    .ID_SA = IIf(IsDBNull(MyTable.Rows(0).Item("ID_SA")), "", MyTable.Rows(0).Item("ID_SA"))
                    .ID_ST = IIf(IsDBNull(MyTable.Rows(0).Item("ID_ST")), "", MyTable.Rows(0).Item("ID_ST"))
                    .PorcTolerancia = IIf(IsDBNull(MyTable.Rows(0).Item("PorcTolerancia")), "", MyTable.Rows(0).Item("PorcTolerancia"))
                    .TipoAlmacen = IIf(IsDBNull(MyTable.Rows(0).Item("TipoAlmacen")), "", MyTable.Rows(0).Item("TipoAlmacen"))
                    .NombreProveedor = IIf(IsDBNull(MyTable.Rows(0).Item("NombreProveedor")), "", MyTable.Rows(0).Item("NombreProveedor"))
                    .NombreDepto = IIf(IsDBNull(MyTable.Rows(0).Item("NombreDepto")), "", MyTable.Rows(0).Item("NombreDepto"))
                    .fhaSistema = IIf(IsDBNull(MyTable.Rows(0).Item("fhaSistema")), Now, MyTable.Rows(0).Item("fhaSistema"))
                    .NombreAlmacen = IIf(IsDBNull(MyTable.Rows(0).Item("NombreAlmacen")), "", MyTable.Rows(0).Item("NombreAlmacen"))
                    .CCtIvaAcre = IIf(IsDBNull(MyTable.Rows(0).Item("CCtIvaAcre")), "", MyTable.Rows(0).Item("CCtIvaAcre"))
                    .CCRetIVA = IIf(IsDBNull(MyTable.Rows(0).Item("CCRetIVA")), "", MyTable.Rows(0).Item("CCRetIVA"))
                    .CCRetISR = IIf(IsDBNull(MyTable.Rows(0).Item("CCRetISR")), "", MyTable.Rows(0).Item("CCRetISR"))
                    .CCRetFlete = IIf(IsDBNull(MyTable.Rows(0).Item("CCRetFlete")), "", MyTable.Rows(0).Item("CCRetFlete"))
                    .CCRetIVAxArr = IIf(IsDBNull(MyTable.Rows(0).Item("CCRetIVAxArr")), "", MyTable.Rows(0).Item("CCRetIVAxArr"))
                    .CCRetISRxArr = IIf(IsDBNull(MyTable.Rows(0).Item("CCRetISRxArr")), "", MyTable.Rows(0).Item("CCRetISRxArr"))
                    .CDBalance = IIf(IsDBNull(MyTable.Rows(0).Item("CDBalance")), "", MyTable.Rows(0).Item("CDBalance"))
                    .TopeDePrecios = IIf(IsDBNull(MyTable.Rows(0).Item("TopeDePrecios")), "", MyTable.Rows(0).Item("TopeDePrecios"))
                    .CCIEPS = IIf(IsDBNull(MyTable.Rows(0).Item("CCIEPS")), "", MyTable.Rows(0).Item("CCIEPS"))
                    .CCTraspaso = IIf(IsDBNull(MyTable.Rows(0).Item("CCTraspaso")), "", MyTable.Rows(0).Item("CCTraspaso"))
                    .ID_ET = IIf(IsDBNull(MyTable.Rows(0).Item("ID_ET")), "", MyTable.Rows(0).Item("ID_ET"))
                    .IdProyectoCompras = IIf(IsDBNull(MyTable.Rows(0).Item("IdProyectoCompras")), "", MyTable.Rows(0).Item("IdProyectoCompras"))
                End With
            End If
            Return MyEntityObject

        Catch ex As Exception
            Dim lMessage As String = String.Format("CLS_ConfigGeneralInfo.GetEntityObject: {0}", ex.Message)
            Console.WriteLine(lMessage)
            Throw New Exception(lMessage)
        End Try
    End Function

    ''' <summary>
    ''' Filter-based read against the caller's ConnString. The num_doc &gt; 0 guard, the rules for
    ''' Filtro and the first-row choice are the same as in the system-connection version.
    ''' </summary>
    Public Function GetEntityObject(ByVal Filtro As String, ByVal ConnString As String) As CLS_ConfigGeneralInfo
        Try
            Dim HeaderTableName As String = Functions.GetHeaderTableName(BookName, ConnString)
            ' With Filtro "ID_ET = 'X1'", the statement becomes "Select * from <table> where
            ' num_doc > 0 and ID_ET = 'X1'".
            Dim SQLString As String = String.Format("Select * from {0} where num_doc > {1} and {2}", HeaderTableName, "0", Filtro)

            Dim MyTable As DataTable = SqlHelper.ExecuteDatatable(SQLString, ConnString)
            Dim MyEntityObject As New CLS_ConfigGeneralInfo
            ' A filter that matches no row with a positive num_doc leaves the default entity to be
            ' returned.
            If Not MyTable Is Nothing AndAlso MyTable.Rows.Count > 0 Then
                'Se desenvuelve un registro del DataTable en el EntityObject
                With MyEntityObject
                    .Id = IIf(IsDBNull(MyTable.Rows(0).Item("Num_Doc")), 0, MyTable.Rows(0).Item("Num_Doc"))
                    .NomEmpresa = IIf(IsDBNull(MyTable.Rows(0).Item("NomEmpresa")), "", MyTable.Rows(0).Item("NomEmpresa"))
                    .ProvAjuste = IIf(IsDBNull(MyTable.Rows(0).Item("ProvAjuste")), "", MyTable.Rows(0).Item("ProvAjuste"))
                    .DeptoAjustes = IIf(IsDBNull(MyTable.Rows(0).Item("DeptoAjustes")), "", MyTable.Rows(0).Item("DeptoAjustes"))
                    .ID_EC = IIf(IsDBNull(MyTable.Rows(0).Item("ID_EC")), "", MyTable.Rows(0).Item("ID_EC"))
                    .ID_ED = IIf(IsDBNull(MyTable.Rows(0).Item("ID_ED")), "", MyTable.Rows(0).Item("ID_ED"))
                    .ID_EDI = IIf(IsDBNull(MyTable.Rows(0).Item("ID_EDI")), "", MyTable.Rows(0).Item("ID_EDI"))
                    .ID_EA = IIf(IsDBNull(MyTable.Rows(0).Item("ID_EA")), "", MyTable.Rows(0).Item("ID_EA"))
                    .ID_SC = IIf(IsDBNull(MyTable.Rows(0).Item("ID_SC")), "", MyTable.Rows(0).Item("ID_SC"))
                    .ID_SD = IIf(IsDBNull(MyTable.Rows(0).Item("ID_SD")), "", MyTable.Rows(0).Item("ID_SD"))
                    .ID_SA = IIf(IsDBNull(MyTable.Rows(0).Item("ID_SA")), "", MyTable.Rows(0).Item("ID_SA"))
                    .ID_ST = IIf(IsDBNull(MyTable.Rows(0).Item("ID_ST")), "", MyTable.Rows(0).Item("ID_ST"))
                    .PorcTolerancia = IIf(IsDBNull(MyTable.Rows(0).Item("PorcTolerancia")), "", MyTable.Rows(0).Item("PorcTolerancia"))
                    .TipoAlmacen = IIf(IsDBNull(MyTable.Rows(0).Item("TipoAlmacen")), "", MyTable.Rows(0).Item("TipoAlmacen"))
                    .NombreProveedor = IIf(IsDBNull(MyTable.Rows(0).Item("NombreProveedor")), "", MyTable.Rows(0).Item("NombreProveedor"))
                    .NombreDepto = IIf(IsDBNull(MyTable.Rows(0).Item("NombreDepto")), "", MyTable.Rows(0).Item("NombreDepto"))
                    .fhaSistema = IIf(IsDBNull(MyTable.Rows(0).Item("fhaSistema")), Now, MyTable.Rows(0).Item("fhaSistema"))
                    .NombreAlmacen = IIf(IsDBNull(MyTable.Rows(0).Item("NombreAlmacen")), "", MyTable.Rows(0).Item("NombreAlmacen"))
                    .CCtIvaAcre = IIf(IsDBNull(MyTable.Rows(0).Item("CCtIvaAcre")), "", MyTable.Rows(0).Item("CCtIvaAcre"))
                    .CCRetIVA = IIf(IsDBNull(MyTable.Rows(0).Item("CCRetIVA")), "", MyTable.Rows(0).Item("CCRetIVA"))
                    .CCRetISR = IIf(IsDBNull(MyTable.Rows(0).Item("CCRetISR")), "", MyTable.Rows(0).Item("CCRetISR"))
                    .CCRetFlete = IIf(IsDBNull(MyTable.Rows(0).Item("CCRetFlete")), "", MyTable.Rows(0).Item("CCRetFlete"))
                    .CCRetIVAxArr = IIf(IsDBNull(MyTable.Rows(0).Item("CCRetIVAxArr")), "", MyTable.Rows(0).Item("CCRetIVAxArr"))
                    .CCRetISRxArr = IIf(IsDBNull(MyTable.Rows(0).Item("CCRetISRxArr")), "", MyTable.Rows(0).Item("CCRetISRxArr"))
                    .CDBalance = IIf(IsDBNull(MyTable.Rows(0).Item("CDBalance")), "", MyTable.Rows(0).Item("CDBalance"))
                    .TopeDePrecios = IIf(IsDBNull(MyTable.Rows(0).Item("TopeDePrecios")), "", MyTable.Rows(0).Item("TopeDePrecios"))
                    .CCIEPS = IIf(IsDBNull(MyTable.Rows(0).Item("CCIEPS")), "", MyTable.Rows(0).Item("CCIEPS"))
                    .CCTraspaso = IIf(IsDBNull(MyTable.Rows(0).Item("CCTraspaso")), "", MyTable.Rows(0).Item("CCTraspaso"))
                    .ID_ET = IIf(IsDBNull(MyTable.Rows(0).Item("ID_ET")), "", MyTable.Rows(0).Item("ID_ET"))
                    .IdProyectoCompras = IIf(IsDBNull(MyTable.Rows(0).Item("IdProyectoCompras")), "", MyTable.Rows(0).Item("IdProyectoCompras"))
                End With
            End If
            Return MyEntityObject

        Catch ex As Exception
            Dim lMessage As String = String.Format("CLS_ConfigGeneralInfo.GetEntityObject: {0}", ex.Message)
            Console.WriteLine(lMessage)
            Throw New Exception(lMessage)
        End Try
    End Function
#End Region

#Region "Insert"
    ''' <summary>
    ''' Adds a new configuration record through Functions.InsertInBook on the system connection and
    ''' returns that helper's integer result unchanged. The entity's Id is not sent, so the stored
    ''' num_doc is not taken from .Id.
    ''' </summary>
    Public Function Insert(ByVal EntityObject As CLS_ConfigGeneralInfo) As Integer
        Try

            ' A Nothing argument raises an exception inside the Try, so the caller receives it
            ' wrapped as "CLS_ConfigGeneralInfo.Insert: No recibí el parámetro de Departamento.".
            If Not EntityObject Is Nothing Then

                ' Each entry pairs a column name with its value and a FieldType tag. The names
                ' must match those the readers look up for a saved record to load back intact.
                Dim ListValues As New List(Of CLS_FieldValues)
                With EntityObject

                    ListValues.Add(New CLS_FieldValues("NomEmpresa", .NomEmpresa, ModEnums.FieldType.Text))
                    ListValues.Add(New CLS_FieldValues("ProvAjuste", .ProvAjuste, ModEnums.FieldType.Text))
                    ListValues.Add(New CLS_FieldValues("DeptoAjustes", .DeptoAjustes, ModEnums.FieldType.Text))
                    ListValues.Add(New CLS_FieldValues("ID_EC", .ID_EC, ModEnums.FieldType.Text))
                    ListValues.Add(New CLS_FieldValues("ID_ED", .ID_ED, ModEnums.FieldType.Text))
                    ListValues.Add(New CLS_FieldValues("ID_EDI", .ID_EDI, ModEnums.FieldType.Text))
                    ListValues.Add(New CLS_FieldValues("ID_EA", .ID_EA, ModEnums.FieldType.Text))
                    ListValues.Add(New CLS_FieldValues("ID_SC", .ID_SC, ModEnums.FieldType.Text))
                    ListValues.Add(New CLS_FieldValues("ID_SD", .ID_SD, ModEnums.FieldType.Text))
                    ListValues.Add(New CLS_FieldValues("ID_SA", .ID_SA, ModEnums.FieldType.Text))
                    ListValues.Add(New CLS_FieldValues("ID_ST", .ID_ST, ModEnums.FieldType.Text))
                    ' PorcTolerancia is the only value tagged Number in this list. CDBalance is
                    ' tagged Flag and fhaSistema DateTime, while every other column goes as Text.
                    ListValues.Add(New CLS_FieldValues("PorcTolerancia", .PorcTolerancia, ModEnums.FieldType.Number))
                    ListValues.Add(New CLS_FieldValues("TipoAlmacen", .TipoAlmacen, ModEnums.FieldType.Text))
                    ListValues.Add(New CLS_FieldValues("NombreProveedor", .NombreProveedor, ModEnums.FieldType.Text))
                    ListValues.Add(New CLS_FieldValues("NombreDepto", .NombreDepto, ModEnums.FieldType.Text))
                    ' CStr formats the date with the current culture and leaves out the time part
                    ' when it is exactly midnight. The text handed on therefore depends on the
                    ' thread's regional settings.
                    ListValues.Add(New CLS_FieldValues("fhaSistema", CStr(.fhaSistema), ModEnums.FieldType.DateTime))
                    ListValues.Add(New CLS_FieldValues("NombreAlmacen", .NombreAlmacen, ModEnums.FieldType.Text))
                    ListValues.Add(New CLS_FieldValues("CCtIvaAcre", .CCtIvaAcre, ModEnums.FieldType.Text))
                    ListValues.Add(New CLS_FieldValues("CCRetIVA", .CCRetIVA, ModEnums.FieldType.Text))
                    ListValues.Add(New CLS_FieldValues("CCRetISR", .CCRetISR, ModEnums.FieldType.Text))
                    ListValues.Add(New CLS_FieldValues("CCRetFlete", .CCRetFlete, ModEnums.FieldType.Text))
                    ListValues.Add(New CLS_FieldValues("CCRetIVAxArr", .CCRetIVAxArr, ModEnums.FieldType.Text))
                    ListValues.Add(New CLS_FieldValues("CCRetISRxArr", .CCRetISRxArr, ModEnums.FieldType.Text))
                    ListValues.Add(New CLS_FieldValues("CDBalance", .CDBalance, ModEnums.FieldType.Flag))
                    ListValues.Add(New CLS_FieldValues("TopeDePrecios", .TopeDePrecios, ModEnums.FieldType.Text))
                    ListValues.Add(New CLS_FieldValues("CCIEPS", .CCIEPS, ModEnums.FieldType.Text))
                    ListValues.Add(New CLS_FieldValues("CCTraspaso", .CCTraspaso, ModEnums.FieldType.Text))
                    ListValues.Add(New CLS_FieldValues("ID_ET", .ID_ET, ModEnums.FieldType.Text))
                    ListValues.Add(New CLS_FieldValues("IdProyectoCompras", .IdProyectoCompras, ModEnums.FieldType.Text))

                End With
                ' The helper receives BookName rather than a table name, which is the same key the
                ' readers pass to GetHeaderTableName.
                Return Functions.InsertInBook(BookName, ListValues, Nothing, CONFIG.SystemConnectionString)
            Else
                Throw New Exception("No recibí el parámetro de Departamento.")
            End If

        Catch ex As Exception
            ' As in the readers, the original exception is replaced by a plain Exception with this
            ' prefix after the same text is written to the console.
            Dim lMessage As String = String.Format("CLS_ConfigGeneralInfo.Insert: {0}", ex.Message)
            Console.WriteLine(lMessage)
            Throw New Exception(lMessage)
        End Try
    End Function

    ''' <summary>
    ''' Works the same as the other Insert but writes through ConnString, and its field list must
    ''' stay identical to the system-connection version.
    ''' </summary>
    Public Function Insert(ByVal EntityObject As CLS_ConfigGeneralInfo, ByVal ConnString As String) As Integer
        Try

            If Not EntityObject Is Nothing Then

                Dim ListValues As New List(Of CLS_FieldValues)
                With EntityObject

                    ListValues.Add(New CLS_FieldValues("NomEmpresa", .NomEmpresa, ModEnums.FieldType.Text))
                    ListValues.Add(New CLS_FieldValues("ProvAjuste", .ProvAjuste, ModEnums.FieldType.Text))
                    ListValues.Add(New CLS_FieldValues("DeptoAjustes", .DeptoAjustes, ModEnums.FieldType.Text))
                    ListValues.Add(New CLS_FieldValues("ID_EC", .ID_EC, ModEnums.FieldType.Text))
                    ListValues.Add(New CLS_FieldValues("ID_ED", .ID_ED, ModEnums.FieldType.Text))
                    ListValues.Add(New CLS_FieldValues("ID_EDI", .ID_EDI, ModEnums.FieldType.Text))
                    ListValues.Add(New CLS_FieldValues("ID_EA", .ID_EA, ModEnums.FieldType.Text))
                    ListValues.Add(New CLS_FieldValues("ID_SC", .ID_SC, ModEnums.FieldType.Text))
                    ListValues.Add(New CLS_FieldValues("ID_SD", .ID_SD, ModEnums.FieldType.Text))
                    ListValues.Add(New CLS_FieldValues("ID_SA", .ID_SA, ModEnums.FieldType.Text))
                    ListValues.Add(New CLS_FieldValues("ID_ST", .ID_ST, ModEnums.FieldType.Text))
                    ListValues.Add(New CLS_FieldValues("PorcTolerancia", .PorcTolerancia, ModEnums.FieldType.Number))
                    ListValues.Add(New CLS_FieldValues("TipoAlmacen", .TipoAlmacen, ModEnums.FieldType.Text))
                    ListValues.Add(New CLS_FieldValues("NombreProveedor", .NombreProveedor, ModEnums.FieldType.Text))
                    ListValues.Add(New CLS_FieldValues("NombreDepto", .NombreDepto, ModEnums.FieldType.Text))
                    ListValues.Add(New CLS_FieldValues("fhaSistema", CStr(.fhaSistema), ModEnums.FieldType.DateTime))
                    ListValues.Add(New CLS_FieldValues("NombreAlmacen", .NombreAlmacen, ModEnums.FieldType.Text))
                    ListValues.Add(New CLS_FieldValues("CCtIvaAcre", .CCtIvaAcre, ModEnums.FieldType.Text))
                    ListValues.Add(New CLS_FieldValues("CCRetIVA", .CCRetIVA, ModEnums.FieldType.Text))
                    ListValues.Add(New CLS_FieldValues("CCRetISR", .CCRetISR, ModEnums.FieldType.Text))
                    ListValues.Add(New CLS_FieldValues("CCRetFlete", .CCRetFlete, ModEnums.FieldType.Text))
                    ListValues.Add(New CLS_FieldValues("CCRetIVAxArr", .CCRetIVAxArr, ModEnums.FieldType.Text))
                    ListValues.Add(New CLS_FieldValues("CCRetISRxArr", .CCRetISRxArr, ModEnums.FieldType.Text))
                    ListValues.Add(New CLS_FieldValues("CDBalance", .CDBalance, ModEnums.FieldType.Flag))
                    ListValues.Add(New CLS_FieldValues("TopeDePrecios", .TopeDePrecios, ModEnums.FieldType.Text))
                    ListValues.Add(New CLS_FieldValues("CCIEPS", .CCIEPS, ModEnums.FieldType.Text))
                    ListValues.Add(New CLS_FieldValues("CCTraspaso", .CCTraspaso, ModEnums.FieldType.Text))
                    ListValues.Add(New CLS_FieldValues("ID_ET", .ID_ET, ModEnums.FieldType.Text))
                    ListValues.Add(New CLS_FieldValues("IdProyectoCompras", .IdProyectoCompras, ModEnums.FieldType.Text))

                End With
                ' Passing the caller-supplied ConnString is the only difference from the other
                ' overload.
                Return Functions.InsertInBook(BookName, ListValues, Nothing, ConnString)
            Else
                Throw New Exception("No recibí el parámetro de Departamento.")
            End If

        Catch ex As Exception
            Dim lMessage As String = String.Format("CLS_ConfigGeneralInfo.Insert: {0}", ex.Message)
            Console.WriteLine(lMessage)
            Throw New Exception(lMessage)
        End Try
    End Function

#End Region

#Region "Update"
    ''' <summary>
    ''' Rewrites the record identified by .Id with every value on the entity, using the system
    ''' connection, and returns the integer from Functions.UpdateInBook. All columns are sent, so
    ''' any property the caller left at its default overwrites the stored value.
    ''' </summary>
    Public Function Update(ByVal EntityObject As CLS_ConfigGeneralInfo) As Integer
        Try
            If Not EntityObject Is Nothing Then

                With EntityObject
                    Dim ListValues As New List(Of CLS_FieldValues)

                    ' Unlike Insert, the key column travels with the values, converted to text and
                    ' tagged Number, and .Id is also passed separately as the record key. An
                    ' entity read from a row whose Num_Doc was null carries Id 0, so its update
                    ' targets key 0.
                    ListValues.Add(New CLS_FieldValues("Num_Doc", CStr(.Id), ModEnums.FieldType.Number))
                    ListValues.Add(New CLS_FieldValues("NomEmpresa", .NomEmpresa, ModEnums.FieldType.Text))
                    ListValues.Add(New CLS_FieldValues("ProvAjuste", .ProvAjuste, ModEnums.FieldType.Text))
                    ListValues.Add(New CLS_FieldValues("DeptoAjustes", .DeptoAjustes, ModEnums.FieldType.Text))
                    ListValues.Add(New CLS_FieldValues("ID_EC", .ID_EC, ModEnums.FieldType.Text))
                    ListValues.Add(New CLS_FieldValues("ID_ED", .ID_ED, ModEnums.FieldType.Text))
                    ListValues.Add(New CLS_FieldValues("ID_EDI", .ID_EDI, ModEnums.FieldType.Text))
                    ListValues.Add(New CLS_FieldValues("ID_EA", .ID_EA, ModEnums.FieldType.Text))
                    ListValues.Add(New CLS_FieldValues("ID_SC", .ID_SC, ModEnums.FieldType.Text))
                    ListValues.Add(New CLS_FieldValues("ID_SD", .ID_SD, ModEnums.FieldType.Text))
                    ListValues.Add(New CLS_FieldValues("ID_SA", .ID_SA, ModEnums.FieldType.Text))
                    ListValues.Add(New CLS_FieldValues("ID_ST", .ID_ST, ModEnums.FieldType.Text))
                    ListValues.Add(New CLS_FieldValues("PorcTolerancia", .PorcTolerancia, ModEnums.FieldType.Number))
                    ListValues.Add(New CLS_FieldValues("TipoAlmacen", .TipoAlmacen, ModEnums.FieldType.Text))
                    ListValues.Add(New CLS_FieldValues("NombreProveedor", .NombreProveedor, ModEnums.FieldType.Text))
                    ListValues.Add(New CLS_FieldValues("NombreDepto", .NombreDepto, ModEnums.FieldType.Text))
                    ' Uses the same culture-dependent CStr conversion as Insert. A date that a
                    ' reader filled from Now because the column was null is written back here as a
                    ' real value.
                    ListValues.Add(New CLS_FieldValues("fhaSistema", CStr(.fhaSistema), ModEnums.FieldType.DateTime))
                    ListValues.Add(New CLS_FieldValues("NombreAlmacen", .NombreAlmacen, ModEnums.FieldType.Text))
                    ListValues.Add(New CLS_FieldValues("CCtIvaAcre", .CCtIvaAcre, ModEnums.FieldType.Text))
                    ListValues.Add(New CLS_FieldValues("CCRetIVA", .CCRetIVA, ModEnums.FieldType.Text))
                    ListValues.Add(New CLS_FieldValues("CCRetISR", .CCRetISR, ModEnums.FieldType.Text))
                    ListValues.Add(New CLS_FieldValues("CCRetFlete", .CCRetFlete, ModEnums.FieldType.Text))
                    ListValues.Add(New CLS_FieldValues("CCRetIVAxArr", .CCRetIVAxArr, ModEnums.FieldType.Text))
                    ListValues.Add(New CLS_FieldValues("CCRetISRxArr", .CCRetISRxArr, ModEnums.FieldType.Text))
                    ListValues.Add(New CLS_FieldValues("CDBalance", .CDBalance, ModEnums.FieldType.Flag))
                    ListValues.Add(New CLS_FieldValues("TopeDePrecios", .TopeDePrecios, ModEnums.FieldType.Text))
                    ListValues.Add(New CLS_FieldValues("CCIEPS", .CCIEPS, ModEnums.FieldType.Text))
                    ListValues.Add(New CLS_FieldValues("CCTraspaso", .CCTraspaso, ModEnums.FieldType.Text))
                    ListValues.Add(New CLS_FieldValues("ID_ET", .ID_ET, ModEnums.FieldType.Text))
                    ' This list must name the same columns as the readers and Insert, so that a
                    ' record that is read, edited and saved keeps every column.
                    ListValues.Add(New CLS_FieldValues("IdProyectoCompras", .IdProyectoCompras, ModEnums.FieldType.Text))

                    'Añade los valores del Unit
                    Return Functions.UpdateInBook(BookName, ListValues, Nothing, .Id, CONFIG.SystemConnectionString)
                End With
            Else
                ' Raised inside the Try, so it reaches the caller as
                ' "CLS_ConfigGeneralInfo.Update: No recibí el parámetro de Departamento.".
                Throw New Exception("No recibí el parámetro de Departamento.")
            End If

        Catch ex As Exception
            Dim lMessage As String = String.Format("CLS_ConfigGeneralInfo.Update: {0}", ex.Message)
            Console.WriteLine(lMessage)
            Throw New Exception(lMessage)
        End Try
    End Function

    ''' <summary>
    ''' Performs the same update, but sends both the values and the key through the caller's
    ''' ConnString.
    ''' </summary>
    Public Function Update(ByVal EntityObject As CLS_ConfigGeneralInfo, ByVal ConnString As String) As Integer
        Try
            If Not EntityObject Is Nothing Then

                With EntityObject
                    Dim ListValues As New List(Of CLS_FieldValues)

                    ' For example, an entity with Id 3 sends "3" for Num_Doc and passes 3 as the
                    ' key to UpdateInBook.
                    ListValues.Add(New CLS_FieldValues("Num_Doc", CStr(.Id), ModEnums.FieldType.Number))
                    ListValues.Add(New CLS_FieldValues("NomEmpresa", .NomEmpresa, ModEnums.FieldType.Text))
                    ListValues.Add(New CLS_FieldValues("ProvAjuste", .ProvAjuste, ModEnums.FieldType.Text))
                    ListValues.Add(New CLS_FieldValues("DeptoAjustes", .DeptoAjustes, ModEnums.FieldType.Text))
                    ListValues.Add(New CLS_FieldValues("ID_EC", .ID_EC, ModEnums.FieldType.Text))
                    ListValues.Add(New CLS_FieldValues("ID_ED", .ID_ED, ModEnums.FieldType.Text))
                    ListValues.Add(New CLS_FieldValues("ID_EDI", .ID_EDI, ModEnums.FieldType.Text))
                    ListValues.Add(New CLS_FieldValues("ID_EA", .ID_EA, ModEnums.FieldType.Text))
                    ListValues.Add(New CLS_FieldValues("ID_SC", .ID_SC, ModEnums.FieldType.Text))
                    ListValues.Add(New CLS_FieldValues("ID_SD", .ID_SD, ModEnums.FieldType.Text))
                    ListValues.Add(New CLS_FieldValues("ID_SA", .ID_SA, ModEnums.FieldType.Text))
                    ListValues.Add(New CLS_FieldValues("ID_ST", .ID_ST, ModEnums.FieldType.Text))
                    ListValues.Add(New CLS_FieldValues("PorcTolerancia", .PorcTolerancia, ModEnums.FieldType.Number))
                    ListValues.Add(New CLS_FieldValues("TipoAlmacen", .TipoAlmacen, ModEnums.FieldType.Text))
                    ListValues.Add(New CLS_FieldValues("NombreProveedor", .NombreProveedor, ModEnums.FieldType.Text))
                    ListValues.Add(New CLS_FieldValues("NombreDepto", .NombreDepto, ModEnums.FieldType.Text))
                    ListValues.Add(New CLS_FieldValues("fhaSistema", CStr(.fhaSistema), ModEnums.FieldType.DateTime))
                    ListValues.Add(New CLS_FieldValues("NombreAlmacen", .NombreAlmacen, ModEnums.FieldType.Text))
                    ListValues.Add(New CLS_FieldValues("CCtIvaAcre", .CCtIvaAcre, ModEnums.FieldType.Text))
                    ListValues.Add(New CLS_FieldValues("CCRetIVA", .CCRetIVA, ModEnums.FieldType.Text))
                    ListValues.Add(New CLS_FieldValues("CCRetISR", .CCRetISR, ModEnums.FieldType.Text))
                    ListValues.Add(New CLS_FieldValues("CCRetFlete", .CCRetFlete, ModEnums.FieldType.Text))
                    ListValues.Add(New CLS_FieldValues("CCRetIVAxArr", .CCRetIVAxArr, ModEnums.FieldType.Text))
                    ListValues.Add(New CLS_FieldValues("CCRetISRxArr", .CCRetISRxArr, ModEnums.FieldType.Text))
                    ListValues.Add(New CLS_FieldValues("CDBalance", .CDBalance, ModEnums.FieldType.Flag))
                    ListValues.Add(New CLS_FieldValues("TopeDePrecios", .TopeDePrecios, ModEnums.FieldType.Text))
                    ListValues.Add(New CLS_FieldValues("CCIEPS", .CCIEPS, ModEnums.FieldType.Text))
                    ListValues.Add(New CLS_FieldValues("CCTraspaso", .CCTraspaso, ModEnums.FieldType.Text))
                    ListValues.Add(New CLS_FieldValues("ID_ET", .ID_ET, ModEnums.FieldType.Text))
                    ListValues.Add(New CLS_FieldValues("IdProyectoCompras", .IdProyectoCompras, ModEnums.FieldType.Text))

                    'Añade los valores del Unit
                    Return Functions.UpdateInBook(BookName, ListValues, Nothing, .Id, ConnString)
                End With
            Else
                Throw New Exception("No recibí el parámetro de Departamento.")
            End If

        Catch ex As Exception
            Dim lMessage As String = String.Format("CLS_ConfigGeneralInfo.Update: {0}", ex.Message)
            Console.WriteLine(lMessage)
            Throw New Exception(lMessage)
        End Try
    End Function

#End Region

    ''' <summary>
    ''' Renames every dbsatellites row whose programCode is 'InventarioNet' to 'Kardex' on the
    ''' system connection. It has no Try block, so a database error reaches the caller unwrapped,
    ''' unlike every other method in this class.
    ''' </summary>
    Public Function CambiaInventarioNETxKardex() As Boolean

        ' The match on 'InventarioNet' is the only condition, so a second run finds no such rows
        ' and changes nothing.
        SqlHelper.ExecuteNonQuery("update dbsatellites set programcode = 'Kardex' where programCode = 'InventarioNet'", CONFIG.SystemConnectionString)
        ' True is returned whenever the statement does not throw, whether it changed rows or not,
        ' because any value returned by ExecuteNonQuery is not used.
        Return True
    End Function

End Class
End Namespace

' Registers report definitions for entry and exit policies and for items with negative stock, and
' runs inventory maintenance procedures. Each report method loads the stored definition by name
' through CLS_ReportBAL, or starts a new one, and overwrites its name, description, Crystal Report
' type and SQL text. It then builds the prompt questions, saves only when the definition's
' ActualizarPorChk flag is set, and returns the report Id. The two policy reports first run a
' script method on a separate CLS_BasicReportDAL instance and then reference its stored procedure.
' The script methods execute stored procedures on the system connection with the shared _Timeout,
' or build a physical inventory document from the product catalog, and rethrow failures with the
' class and method name in front.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook

Namespace InventCore.DataLayer
Partial Public Class CLS_BasicReportDAL

#Region "Reportes"

    ''' <summary>
    ''' Runs ExecuteScript_SP_GeneraPolizaEntrada, then registers a report that executes
    ''' spGeneraPolizaEntrada with four prompted values and returns the report Id.
    ''' </summary>
    Public Function GeneraPolizaEntrada() As Integer
        Dim ReportId As Integer = 0
        Dim ReportName As String = rptGeneraPolizaEntrada
        Dim ReportDesc As String = "Reporte Genera Poliza Entrada"

        Dim _SiNoBAL As New BusinessLayer.CLS_SiNoBAL

        Dim TempData As New DataLayer.CLS_BasicReportDAL
        ' The script method runs on a fresh instance on every call, before the EXEC text is built
        ' and whether or not the definition is later saved.
        Call TempData.ExecuteScript_SP_GeneraPolizaEntrada()

        ' Produces "EXEC <procedure> @FHAINI,@FHAFIN,@SINMOV,@USUARIO". The four tokens are
        ' literal text, not parameters of this call, and they are the same strings used as
        ' FilterName in the questions below, so keep both sides identical when renaming.
        Dim SQLText As String = String.Format("EXEC {0} {1},{2},{3},{4}", spGeneraPolizaEntrada, "@FHAINI", "@FHAFIN", "@SINMOV", "@USUARIO")

        ''Primero defino la estructura del reporte
        Dim _ReportBAL As New CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL

        ''---------------------------------------------------------------------------
        ''Generacion del Reporte
        Dim _ReportInfo As CoreFoundation.eBook.EntityObjects.CLS_ReportInfo = _ReportBAL.GetReport(ReportName)
        ' A missing definition, or one whose Id is 0 or negative, is replaced by a new object. An
        ' existing one is reused, so its Id survives and the four fields set below are
        ' overwritten.
        If _ReportInfo Is Nothing OrElse _ReportInfo.Id <= 0 Then _ReportInfo = New CoreFoundation.eBook.EntityObjects.CLS_ReportInfo
        With _ReportInfo
            .Name = ReportName
            .Description = ReportDesc

            .ReportType = CoreFoundation.eBook.EntityObjects.CLS_ReportInfo.eReportType.CrystalReport
            .SQLStatement = SQLText
        End With

        ' Questions are added in the same order as the tokens in the EXEC text: start date, end
        ' date, include-accounts-without-movement flag, user.
        Dim ReportQuestions As New List(Of CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo)
        Dim _ReportQuestionInfo As CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo

        _ReportQuestionInfo = New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo
        _ReportQuestionInfo.FilterName = "@FHAINI"
        _ReportQuestionInfo.FilterPrompt = "Fecha inicial"
        _ReportQuestionInfo.FieldType = "FECHA"
        _ReportQuestionInfo.CompareOperator = "="
        ReportQuestions.Add(_ReportQuestionInfo)

        _ReportQuestionInfo = New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo
        _ReportQuestionInfo.FilterName = "@FHAFIN"
        _ReportQuestionInfo.FilterPrompt = "Fecha Final"
        _ReportQuestionInfo.FieldType = "FECHA"
        _ReportQuestionInfo.CompareOperator = "="
        ReportQuestions.Add(_ReportQuestionInfo)

        _ReportQuestionInfo = New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo
        _ReportQuestionInfo.FilterName = "@SINMOV"
        _ReportQuestionInfo.FilterPrompt = "Incluir Cuentas sin Movimientos"
        _ReportQuestionInfo.FieldType = "TEXTO"
        _ReportQuestionInfo.CompareOperator = "="
        ' The yes/no help list backs this prompt, and "N" is its default value.
        _ReportQuestionInfo.HelpId = _SiNoBAL.GetHelp_SiNo
        _ReportQuestionInfo.DefaultValue = "N"
        ReportQuestions.Add(_ReportQuestionInfo)

        _ReportQuestionInfo = New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo
        _ReportQuestionInfo.FilterName = "@USUARIO"
        _ReportQuestionInfo.FilterPrompt = "Usuario"
        _ReportQuestionInfo.FieldType = "TEXTO"
        _ReportQuestionInfo.CompareOperator = "="
        ' EnvironmentVariable is set only on this question, and it has no DefaultValue.
        _ReportQuestionInfo.EnvironmentVariable = 1
        ReportQuestions.Add(_ReportQuestionInfo)

        ''---------------------------------------------------------------------------
        ''Actualizar Estructura de la Poliza
        If _ReportInfo.ActualizarPorChk Then
            ' Save runs only when ActualizarPorChk is true on the loaded or new definition.
            ' Otherwise the stored structure and questions stay as they were, and ReportId keeps 0
            ' until the Id check that follows.
            ReportId = _ReportBAL.Save(_ReportInfo, ReportQuestions)
        End If

        '----------------------------------------------------------------
        ''Recupero el Id del Sistema.
        If _ReportInfo.Id > 0 Then ReportId = _ReportInfo.Id

        _ReportInfo = Nothing
        ' Worked cases: an existing definition with Id 12 returns 12 whether or not it was saved.
        ' A new definition with the flag off returns 0. A new one that is saved returns its Id if
        ' Save left a positive one on the object, else Save's return value.
        Return ReportId
    End Function

    ''' <summary>
    ''' Same steps as GeneraPolizaEntrada. Only the report name, description, script method and
    ''' stored procedure differ, and the question list is identical.
    ''' </summary>
    Public Function GeneraPolizaSalida() As Integer
        Dim ReportId As Integer = 0
        Dim ReportName As String = rptGeneraPolizaSalida
        Dim ReportDesc As String = "Reporte Genera Poliza Salida"

        Dim _SiNoBAL As New BusinessLayer.CLS_SiNoBAL

        Dim TempData As New DataLayer.CLS_BasicReportDAL
        ' The exit-side script method runs first, on every call, before the EXEC text refers to
        ' spGeneraPolizaSalida.
        Call TempData.ExecuteScript_SP_GeneraPolizaSalida()

        Dim SQLText As String = String.Format("EXEC {0} {1},{2},{3},{4}", spGeneraPolizaSalida, "@FHAINI", "@FHAFIN", "@SINMOV", "@USUARIO")

        ''Primero defino la estructura del reporte
        Dim _ReportBAL As New CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL

        ''---------------------------------------------------------------------------
        ''Generacion del Reporte
        Dim _ReportInfo As CoreFoundation.eBook.EntityObjects.CLS_ReportInfo = _ReportBAL.GetReport(ReportName)
        If _ReportInfo Is Nothing OrElse _ReportInfo.Id <= 0 Then _ReportInfo = New CoreFoundation.eBook.EntityObjects.CLS_ReportInfo
        With _ReportInfo
            .Name = ReportName
            .Description = ReportDesc

            .ReportType = CoreFoundation.eBook.EntityObjects.CLS_ReportInfo.eReportType.CrystalReport
            .SQLStatement = SQLText
        End With

        Dim ReportQuestions As New List(Of CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo)
        Dim _ReportQuestionInfo As CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo

        _ReportQuestionInfo = New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo
        _ReportQuestionInfo.FilterName = "@FHAINI"
        _ReportQuestionInfo.FilterPrompt = "Fecha inicial"
        _ReportQuestionInfo.FieldType = "FECHA"
        _ReportQuestionInfo.CompareOperator = "="
        ReportQuestions.Add(_ReportQuestionInfo)

        _ReportQuestionInfo = New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo
        _ReportQuestionInfo.FilterName = "@FHAFIN"
        _ReportQuestionInfo.FilterPrompt = "Fecha Final"
        _ReportQuestionInfo.FieldType = "FECHA"
        _ReportQuestionInfo.CompareOperator = "="
        ReportQuestions.Add(_ReportQuestionInfo)

        _ReportQuestionInfo = New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo
        _ReportQuestionInfo.FilterName = "@SINMOV"
        _ReportQuestionInfo.FilterPrompt = "Incluir Cuentas sin Movimientos"
        _ReportQuestionInfo.FieldType = "TEXTO"
        _ReportQuestionInfo.CompareOperator = "="
        _ReportQuestionInfo.HelpId = _SiNoBAL.GetHelp_SiNo
        _ReportQuestionInfo.DefaultValue = "N"
        ReportQuestions.Add(_ReportQuestionInfo)

        _ReportQuestionInfo = New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo
        _ReportQuestionInfo.FilterName = "@USUARIO"
        _ReportQuestionInfo.FilterPrompt = "Usuario"
        _ReportQuestionInfo.FieldType = "TEXTO"
        _ReportQuestionInfo.CompareOperator = "="
        _ReportQuestionInfo.EnvironmentVariable = 1
        ReportQuestions.Add(_ReportQuestionInfo)

        ''---------------------------------------------------------------------------
        ''Actualizar Estructura de la Poliza
        If _ReportInfo.ActualizarPorChk Then
            ReportId = _ReportBAL.Save(_ReportInfo, ReportQuestions)
        End If

        '----------------------------------------------------------------
        ''Recupero el Id del Sistema.
        If _ReportInfo.Id > 0 Then ReportId = _ReportInfo.Id

        _ReportInfo = Nothing
        ' Same return rule as GeneraPolizaEntrada: a positive Id wins over Save's result, and 0
        ' means the definition was neither found nor given an Id.
        Return ReportId
    End Function

    ''' <summary>
    ''' Registers a report whose SQL comes from the RPT_ArticulosNegativos resource instead of a
    ''' stored procedure, with no prompt questions.
    ''' </summary>
    Public Function GeneraArticulosNegativos() As Integer
        Dim ReportId As Integer = 0
        Dim SQLText As String = My.Resources.RPT_ArticulosNegativos
        Dim ReportName As String = rptArticulosNegativos
        Dim ReportDesc As String = "Reporte Genera Listado de Articulos con Negativos"

        ' The resource text names the product header table by the placeholder EPRODUCTENC. The
        ' real header table of the eProduct book is looked up on the system connection and swapped
        ' in. Replace is case-sensitive and changes every occurrence, so a placeholder written in
        ' another case stays as it is.
        Dim TableName = CoreFoundation.eBOOK.DataLayer.Functions.GetHeaderTableName("eProduct", PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
        SQLText = SQLText.Replace("EPRODUCTENC", TableName)

        ''Primero defino la estructura del reporte
        Dim _ReportBAL As New CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL

        ''---------------------------------------------------------------------------
        ''Generacion del Reporte
        Dim _ReportInfo As CoreFoundation.eBook.EntityObjects.CLS_ReportInfo = _ReportBAL.GetReport(ReportName)
        If _ReportInfo Is Nothing OrElse _ReportInfo.Id <= 0 Then _ReportInfo = New CoreFoundation.eBook.EntityObjects.CLS_ReportInfo
        With _ReportInfo
            .Name = ReportName
            .Description = ReportDesc

            .ReportType = CoreFoundation.eBook.EntityObjects.CLS_ReportInfo.eReportType.CrystalReport
            .SQLStatement = SQLText
        End With

        ' The list stays empty, so a save writes the definition with zero questions.
        Dim ReportQuestions As New List(Of CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo)

        ''---------------------------------------------------------------------------
        ''Actualizar Estructura del Reporte
        If _ReportInfo.ActualizarPorChk Then
            ReportId = _ReportBAL.Save(_ReportInfo, ReportQuestions)
        End If

        '----------------------------------------------------------------
        ''Recupero el Id del Sistema.
        If _ReportInfo.Id > 0 Then ReportId = _ReportInfo.Id

        _ReportInfo = Nothing
        ' Same return rule as the policy reports.
        Return ReportId
    End Function

#End Region

#Region "Scripts"

    ''' <summary>
    ''' Builds one physical inventory document listing each product returned by FindBy, with zero
    ''' counted units, and saves it. Returns True after saving and showing a message box; a failure
    ''' is rethrown instead of returning False.
    ''' </summary>
    Public Function GeneraInventFisicoINI() As Boolean
        Try
            Dim _InventBAL As New BusinessLayer.CLS_InventarioFisicoBAL
            Dim _InventInfo As New EntityObjects.CLS_InventarioFisicoInfo

            Dim _ConfigBAL As New BusinessLayer.CLS_ConfigGeneralBAL
            Dim _ConfigInfo As New EntityObjects.CLS_ConfigGeneralInfo

            Dim ProductBAL As New BusinessLayer.CLS_eProductBAL
            Dim ProductInfo As New CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_ProductInfo
            Dim ProductList As List(Of CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_ProductInfo)
            ' FindBy receives a freshly constructed product, so the list is whatever FindBy
            ' returns for default-valued criteria.
            ProductList = ProductBAL.FindBy(ProductInfo)

            ' Configuration row num_doc = 1 supplies the system date used as the capture date, and
            ' the document starts with Estatus 0.
            _ConfigInfo = _ConfigBAL.GetEntityObject("num_doc = 1")
            _InventInfo.Estatus = 0
            _InventInfo.FechaCaptura = _ConfigInfo.fhaSistema

            For Each ProductTemp In ProductList
                Dim _detInfo As New EntityObjects.CLS_InventarioFisicoDETInfo
                Dim TempProd As CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_ProductInfo

                ' Each product is loaded again by its Id, one query per product. Code, description
                ' and stock come from this reloaded object rather than from the FindBy result.
                TempProd = ProductBAL.GetEntityObject(String.Format("num_doc = {0}", ProductTemp.Id.ToString))

                _detInfo.Unidades = 0
                _detInfo.Articulo = TempProd.Code
                _detInfo.Descripcion = TempProd.Description
                _detInfo.Existencia = TempProd.QuantityStock
                ' When quantity is positive, the average price is monetary stock divided by
                ' quantity, rounded to 5 decimals; e.g. 1000 / 3 gives 333.33333. With zero or
                ' negative quantity, the last entry price rounded to 5 decimals is used. IIf
                ' evaluates both branches, so the division is computed even when its result is not
                ' chosen.
                _detInfo.PrecioPromedio = IIf(TempProd.QuantityStock > 0,
                                            Math.Round(System.Convert.ToDouble(TempProd.MonetaryStock) / TempProd.QuantityStock, 5),
                                            Math.Round(TempProd.LastEntryPrice, 5))
                ' With Unidades fixed at 0, the difference is the negated stock: stock 15 gives
                ' -15.
                _detInfo.Diferencia = _detInfo.Unidades - _detInfo.Existencia

                _InventInfo.Detalle.Add(_detInfo)
            Next

            ' Lines are held in memory until this single Save, so an exception inside the loop
            ' stops the method before anything is saved.
            _InventBAL.Save(_InventInfo)
            MsgBox("Documento Generado.")
            Return True
        Catch ex As Exception
            ' Only the message moves into the new exception. The original is not attached as
            ' InnerException, so its stack trace ends here.
            Dim Texto = String.Format("CLS_BasicReportDAL.GeneraInventFisicoINI: {0}", ex.Message)
            Console.WriteLine(Texto)
            Throw New Exception(Texto)
        End Try
    End Function

    ''' <summary>
    ''' Runs spGeneraRecalculoExistencia with month and year written as bare numbers; e.g. Mes 3
    ''' appears as 3 in the EXEC text. Unlike the other script methods, this one rethrows without
    ''' writing to the console.
    ''' </summary>
    Public Function ExecuteRecalculoExistencia(ByVal Mes As Integer, ByVal Anio As Integer) As Boolean
        Try
            PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery(
                String.Format("EXEC {0} {1},{2}",
                               spGeneraRecalculoExistencia, Mes.ToString, Anio.ToString),
                PROCNASA.GLOBAL.CONFIG.SystemConnectionString,
                _Timeout)
            Return True
        Catch ex As Exception
            Throw New Exception(String.Format("CLS_BasicReportDAL.ExecuteRecalculoExistencia: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Runs spGeneraCierreDia with no arguments, and returns True or throws, never False.
    ''' </summary>
    Public Function ExecuteCierreDia() As Boolean
        Try
            PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery(
                String.Format("EXEC {0} ",
                               spGeneraCierreDia),
                PROCNASA.GLOBAL.CONFIG.SystemConnectionString,
                _Timeout)
            Return True
        Catch ex As Exception
            Dim Texto = String.Format("CLS_BasicReportDAL.ExecuteCierreDia: {0}", ex.Message)
            Console.WriteLine(Texto)
            Throw New Exception(Texto)
        End Try
    End Function

    Public Function ExecuteApertura(ByVal Fecha As Date) As Boolean
        Try
            ' The date goes in as a quoted year-month-day string built from its parts without zero
            ' padding, so day 7 of month 3 becomes '<year>-3-7'. Building it from the parts keeps
            ' the current culture's date format out of the text.
            PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery(
                String.Format("EXEC {0} '{1}-{2}-{3}' ",
                               spGeneraApertura, Fecha.Year.ToString, Fecha.Month.ToString, Fecha.Day.ToString),
                PROCNASA.GLOBAL.CONFIG.SystemConnectionString,
                _Timeout)
            Return True
        Catch ex As Exception
            Dim Texto = String.Format("CLS_BasicReportDAL.ExecuteApertura: {0}", ex.Message)
            Console.WriteLine(Texto)
            Throw New Exception(Texto)
        End Try
    End Function

    ''' <summary>
    ''' Looks up a product by CLAVE on the system connection and replicates it to the connection
    ''' given. A Nothing key is searched as an empty string, and single quotes are doubled so the
    ''' key stays one SQL string literal.
    ''' </summary>
    Private Sub ValidaArticulo(Clave As String, ConnString As String)
        Try
            Dim ProductBAL As New BusinessLayer.CLS_eProductBAL
            Dim ProductDAL As New CLS_eProductDAL
            Dim eProductInfo As New CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_ProductInfo

            eProductInfo = ProductBAL.GetEntityObject(String.Format("CLAVE='{0}'", If(Clave, "").Replace("'", "''")))

            ProductDAL.Replicate(eProductInfo, ConnString)

        Catch ex As Exception
            Dim Texto = String.Format("CLS_BasicReportDAL.ValidaArticulo: {0}", ex.Message)
            Console.WriteLine(Texto)
            Throw New Exception(Texto)
        End Try
    End Sub

#End Region

End Class

End Namespace

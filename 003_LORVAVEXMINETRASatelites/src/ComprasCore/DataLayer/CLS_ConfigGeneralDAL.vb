Imports LORVAVEX.MINETRA.Satelites.ComprasCore.EntityObjects
Imports LORVAVEX.PROCNASA.GLOBAL
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Common.BusinessLayer
Imports LORVAVEX.EVRERA.Utilitarios

Namespace ComprasCore.DataLayer

    ''' -----------------------------------------------------------------------------
    ''' Class	 : CLS_ConfigGeneralDAL
    ''' -----------------------------------------------------------------------------
    Public Class CLS_ConfigGeneralDAL
        ''' <summary>
        ''' Reads and writes the configuration record stored under the book named by BookName. Each
        ''' GetEntityObject overload selects header rows and copies the first one into a
        ''' CLS_ConfigGeneralInfo. Insert and Update instead turn such an object into a list of
        ''' CLS_FieldValues and pass it to InsertinBook or UpdateinBook. The header table is not
        ''' named directly: GetHeaderTableName resolves it at run time from BookName and a
        ''' connection string, so BookName ties reads and writes to the same data. Each operation
        ''' comes in two otherwise identical overloads, one on CONFIG.SystemConnectionString and one
        ''' on an explicit connection string, and both copies must be kept in step. The class holds
        ''' only constants, so calls need no particular order, and every method wraps any failure in
        ''' a new Exception after writing it to the console.
        ''' </summary>
        Public Const BookName As String = "COM_Config_General"
        Public Const HeaderTableName As String = "COM_Config_GeneralENC"
        Public Const DetailTableName As String = "COM_Config_GeneralDET"
        'Conector del Libro
        Public Const BindingName As String = "Binding-" & BookName
        ''' <summary>
        ''' BindingName and SubSetName are built by prefixing BookName at compile time, giving
        ''' "Binding-COM_Config_General" and "SubSet-COM_Config_General", so renaming BookName
        ''' renames both.
        ''' </summary>
        Public Const SubSetName As String = "SubSet-" & BookName

#Region "Get EntityObject"
        ''' <summary>
        ''' Loads the record whose num_doc equals Num_Doc on the system connection. Only the first
        ''' returned row is mapped. When no row comes back, the caller gets a new, unpopulated
        ''' CLS_ConfigGeneralInfo rather than Nothing, so a Nothing check cannot detect a missing
        ''' record.
        ''' </summary>
        Public Function GetEntityObject(ByVal Num_Doc As Integer) As CLS_ConfigGeneralInfo
            Try
                ' The table name is resolved for BookName on the same connection the select will
                ' use, so the lookup and the query always target the same database.
                Dim header As String = GetHeaderTableName(CLS_ConfigGeneralDAL.BookName, CONFIG.SystemConnectionString)
                ' The integer is formatted straight into the SQL text. For example, Num_Doc = 7
                ' yields "Select * from <header> where num_doc = 7", where <header> is the name
                ' returned above.
                Dim dtbHead As DataTable = SqlHelper.ExecuteDatatable(String.Format("Select * from {0} where num_doc = {1}", header, Num_Doc), CONFIG.SystemConnectionString)
                ' Created before the row check so that an empty result still returns an object
                ' instead of Nothing.
                Dim eoContabilidadGlobal = New CLS_ConfigGeneralInfo
                    ' A Nothing table and a table with zero rows both skip the mapping and fall
                    ' through to returning the blank object.
                    If Not (dtbHead Is Nothing) AndAlso dtbHead.Rows.Count > 0 Then
                        ' Each column is mapped with IIf. A DBNull becomes a default: 0 here and
                        ' for PorcTolerancia, Now for fhaSistema, and "" for every other column.
                        ' Any other value is assigned from the Object that IIf returns, so
                        ' conversion to the property's type happens at assignment. A column
                        ' missing from the result makes DataRow.Item throw, and the Catch below
                        ' wraps that error.
                        eoContabilidadGlobal.Id = IIf(IsDBNull(dtbHead.Rows(0).Item("Num_Doc")), 0, dtbHead.Rows(0).Item("Num_Doc"))
                        eoContabilidadGlobal.NomEmpresa = IIf(IsDBNull(dtbHead.Rows(0).Item("NomEmpresa")), "", dtbHead.Rows(0).Item("NomEmpresa"))
                        eoContabilidadGlobal.ProvAjuste = IIf(IsDBNull(dtbHead.Rows(0).Item("ProvAjuste")), "", dtbHead.Rows(0).Item("ProvAjuste"))
                        eoContabilidadGlobal.DeptoAjustes = IIf(IsDBNull(dtbHead.Rows(0).Item("DeptoAjustes")), "", dtbHead.Rows(0).Item("DeptoAjustes"))
                        eoContabilidadGlobal.ID_OC = IIf(IsDBNull(dtbHead.Rows(0).Item("ID_OC")), "", dtbHead.Rows(0).Item("ID_OC"))
                        eoContabilidadGlobal.ID_SUR = IIf(IsDBNull(dtbHead.Rows(0).Item("ID_SUR")), "", dtbHead.Rows(0).Item("ID_SUR"))
                        eoContabilidadGlobal.ID_REQ = IIf(IsDBNull(dtbHead.Rows(0).Item("ID_REQ")), "", dtbHead.Rows(0).Item("ID_REQ"))
                        eoContabilidadGlobal.ID_RA = IIf(IsDBNull(dtbHead.Rows(0).Item("ID_RA")), "", dtbHead.Rows(0).Item("ID_RA"))
                        eoContabilidadGlobal.ID_RC = IIf(IsDBNull(dtbHead.Rows(0).Item("ID_RC")), "", dtbHead.Rows(0).Item("ID_RC"))
                        ' PorcTolerancia is the only column besides Num_Doc with a numeric
                        ' default, and Insert and Update write it back tagged FieldType_Number.
                        eoContabilidadGlobal.PorcTolerancia = IIf(IsDBNull(dtbHead.Rows(0).Item("PorcTolerancia")), 0, dtbHead.Rows(0).Item("PorcTolerancia"))
                        eoContabilidadGlobal.NombreProveedor = IIf(IsDBNull(dtbHead.Rows(0).Item("NombreProveedor")), "", dtbHead.Rows(0).Item("NombreProveedor"))
                        eoContabilidadGlobal.NombreDepto = IIf(IsDBNull(dtbHead.Rows(0).Item("NombreDepto")), "", dtbHead.Rows(0).Item("NombreDepto"))
                        ' A null fhaSistema is replaced by the local time at the moment of
                        ' reading. Two reads of the same row can therefore return different dates,
                        ' and a later Update writes that substituted time into the table.
                        eoContabilidadGlobal.fhaSistema = IIf(IsDBNull(dtbHead.Rows(0).Item("fhaSistema")), Now, dtbHead.Rows(0).Item("fhaSistema"))
                        eoContabilidadGlobal.TopeDePrecios = IIf(IsDBNull(dtbHead.Rows(0).Item("TopeDePrecios")), "", dtbHead.Rows(0).Item("TopeDePrecios"))
                        eoContabilidadGlobal.Contabilizar = IIf(IsDBNull(dtbHead.Rows(0).Item("Contabilizar")), "", dtbHead.Rows(0).Item("Contabilizar"))
                        eoContabilidadGlobal.PreciosConFecha = IIf(IsDBNull(dtbHead.Rows(0).Item("PreciosConFecha")), "", dtbHead.Rows(0).Item("PreciosConFecha"))
                        eoContabilidadGlobal.ID_OCS = IIf(IsDBNull(dtbHead.Rows(0).Item("ID_OCS")), "", dtbHead.Rows(0).Item("ID_OCS"))
                        eoContabilidadGlobal.ID_OCF = IIf(IsDBNull(dtbHead.Rows(0).Item("ID_OCF")), "", dtbHead.Rows(0).Item("ID_OCF"))
                        eoContabilidadGlobal.ID_OCD = IIf(IsDBNull(dtbHead.Rows(0).Item("ID_OCD")), "", dtbHead.Rows(0).Item("ID_OCD"))
                    End If

                    Return eoContabilidadGlobal

            Catch ex As Exception
                ' Any failure is written to the console and rethrown with this prefix, for example
                ' "CLS_ConfigGeneralInfo.GetEntityObject: <original message>". This covers the
                ' table-name lookup, the SQL execution and the column mapping.
                Dim msg As String = String.Format("CLS_ConfigGeneralInfo.GetEntityObject: {0}", ex.Message)
                Console.WriteLine(msg)
                ' The new Exception carries only the message text. Callers above this layer
                ' therefore see System.Exception rather than the original type and cannot catch
                ' specific database exceptions by type.
                Throw New Exception(msg)
            End Try
        End Function

        ''' <summary>
        ''' Loads the first row matching a caller-supplied SQL condition on the system connection.
        ''' Filtro is appended verbatim after "num_doc &gt; 0 and", so it must be a complete boolean
        ''' expression over the header table's columns. For example, Filtro = "NomEmpresa = 'A'"
        ''' produces "Select * from &lt;header&gt; where num_doc &gt; 0 and NomEmpresa = 'A'". An
        ''' empty Filtro leaves a trailing "and", so the query fails and surfaces through the Catch.
        ''' </summary>
        Public Function GetEntityObject(ByVal Filtro As String) As CLS_ConfigGeneralInfo
            Try
                Dim header As String = GetHeaderTableName(CLS_ConfigGeneralDAL.BookName, CONFIG.SystemConnectionString)
                ' The fixed num_doc > 0 term excludes rows whose num_doc is zero or negative.
                ' There is no ORDER BY, so when several rows match, the one mapped below is
                ' whichever the database returns first.
                Dim dtbHead As DataTable = SqlHelper.ExecuteDatatable(String.Format("Select * from {0} where num_doc > {1} and {2}", header, "0", Filtro), CONFIG.SystemConnectionString)
                Dim eoContabilidadGlobal = New CLS_ConfigGeneralInfo
                    ' This is the same column-to-property copy used by every GetEntityObject
                    ' overload. A column added to the table has to be added to all four copies and
                    ' to the Insert and Update field lists.
                    If Not (dtbHead Is Nothing) AndAlso dtbHead.Rows.Count > 0 Then
                        eoContabilidadGlobal.Id = IIf(IsDBNull(dtbHead.Rows(0).Item("Num_Doc")), 0, dtbHead.Rows(0).Item("Num_Doc"))
                        eoContabilidadGlobal.NomEmpresa = IIf(IsDBNull(dtbHead.Rows(0).Item("NomEmpresa")), "", dtbHead.Rows(0).Item("NomEmpresa"))
                        eoContabilidadGlobal.ProvAjuste = IIf(IsDBNull(dtbHead.Rows(0).Item("ProvAjuste")), "", dtbHead.Rows(0).Item("ProvAjuste"))
                        eoContabilidadGlobal.DeptoAjustes = IIf(IsDBNull(dtbHead.Rows(0).Item("DeptoAjustes")), "", dtbHead.Rows(0).Item("DeptoAjustes"))
                        eoContabilidadGlobal.ID_OC = IIf(IsDBNull(dtbHead.Rows(0).Item("ID_OC")), "", dtbHead.Rows(0).Item("ID_OC"))
                        eoContabilidadGlobal.ID_SUR = IIf(IsDBNull(dtbHead.Rows(0).Item("ID_SUR")), "", dtbHead.Rows(0).Item("ID_SUR"))
                        eoContabilidadGlobal.ID_REQ = IIf(IsDBNull(dtbHead.Rows(0).Item("ID_REQ")), "", dtbHead.Rows(0).Item("ID_REQ"))
                        eoContabilidadGlobal.ID_RA = IIf(IsDBNull(dtbHead.Rows(0).Item("ID_RA")), "", dtbHead.Rows(0).Item("ID_RA"))
                        eoContabilidadGlobal.ID_RC = IIf(IsDBNull(dtbHead.Rows(0).Item("ID_RC")), "", dtbHead.Rows(0).Item("ID_RC"))
                        eoContabilidadGlobal.PorcTolerancia = IIf(IsDBNull(dtbHead.Rows(0).Item("PorcTolerancia")), 0, dtbHead.Rows(0).Item("PorcTolerancia"))
                        eoContabilidadGlobal.NombreProveedor = IIf(IsDBNull(dtbHead.Rows(0).Item("NombreProveedor")), "", dtbHead.Rows(0).Item("NombreProveedor"))
                        eoContabilidadGlobal.NombreDepto = IIf(IsDBNull(dtbHead.Rows(0).Item("NombreDepto")), "", dtbHead.Rows(0).Item("NombreDepto"))
                        eoContabilidadGlobal.fhaSistema = IIf(IsDBNull(dtbHead.Rows(0).Item("fhaSistema")), Now, dtbHead.Rows(0).Item("fhaSistema"))
                        eoContabilidadGlobal.TopeDePrecios = IIf(IsDBNull(dtbHead.Rows(0).Item("TopeDePrecios")), "", dtbHead.Rows(0).Item("TopeDePrecios"))
                        eoContabilidadGlobal.Contabilizar = IIf(IsDBNull(dtbHead.Rows(0).Item("Contabilizar")), "", dtbHead.Rows(0).Item("Contabilizar"))
                        eoContabilidadGlobal.PreciosConFecha = IIf(IsDBNull(dtbHead.Rows(0).Item("PreciosConFecha")), "", dtbHead.Rows(0).Item("PreciosConFecha"))
                        eoContabilidadGlobal.ID_OCS = IIf(IsDBNull(dtbHead.Rows(0).Item("ID_OCS")), "", dtbHead.Rows(0).Item("ID_OCS"))
                        eoContabilidadGlobal.ID_OCF = IIf(IsDBNull(dtbHead.Rows(0).Item("ID_OCF")), "", dtbHead.Rows(0).Item("ID_OCF"))
                        eoContabilidadGlobal.ID_OCD = IIf(IsDBNull(dtbHead.Rows(0).Item("ID_OCD")), "", dtbHead.Rows(0).Item("ID_OCD"))
                    End If

                    Return eoContabilidadGlobal
            Catch ex As Exception
                ' The message prefix is identical across all four GetEntityObject overloads, so
                ' the text alone does not show which overload failed.
                Dim msg As String = String.Format("CLS_ConfigGeneralInfo.GetEntityObject: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function
#End Region
        ''' <summary>
        ''' Same lookup by Num_Doc as the first overload, but every database access uses ConnString
        ''' instead of CONFIG.SystemConnectionString, so the record can be read from another
        ''' database.
        ''' </summary>
        Public Function GetEntityObject(ByVal Num_Doc As Integer, ByVal ConnString As String) As CLS_ConfigGeneralInfo
            Try
                ' GetHeaderTableName also receives ConnString, so the table name is resolved in
                ' the same database that the select runs against.
                Dim header As String = GetHeaderTableName(CLS_ConfigGeneralDAL.BookName, ConnString)
                ' As in the first overload, Num_Doc is formatted into the SQL text and a missing
                ' row leaves the returned object unpopulated.
                Dim dtbHead As DataTable = SqlHelper.ExecuteDatatable(String.Format("Select * from {0} where num_doc = {1}", header, Num_Doc), ConnString)
                Dim eoContabilidadGlobal = New CLS_ConfigGeneralInfo
                    If Not (dtbHead Is Nothing) AndAlso dtbHead.Rows.Count > 0 Then
                        eoContabilidadGlobal.Id = IIf(IsDBNull(dtbHead.Rows(0).Item("Num_Doc")), 0, dtbHead.Rows(0).Item("Num_Doc"))
                        eoContabilidadGlobal.NomEmpresa = IIf(IsDBNull(dtbHead.Rows(0).Item("NomEmpresa")), "", dtbHead.Rows(0).Item("NomEmpresa"))
                        eoContabilidadGlobal.ProvAjuste = IIf(IsDBNull(dtbHead.Rows(0).Item("ProvAjuste")), "", dtbHead.Rows(0).Item("ProvAjuste"))
                        eoContabilidadGlobal.DeptoAjustes = IIf(IsDBNull(dtbHead.Rows(0).Item("DeptoAjustes")), "", dtbHead.Rows(0).Item("DeptoAjustes"))
                        eoContabilidadGlobal.ID_OC = IIf(IsDBNull(dtbHead.Rows(0).Item("ID_OC")), "", dtbHead.Rows(0).Item("ID_OC"))
                        eoContabilidadGlobal.ID_SUR = IIf(IsDBNull(dtbHead.Rows(0).Item("ID_SUR")), "", dtbHead.Rows(0).Item("ID_SUR"))
                        eoContabilidadGlobal.ID_REQ = IIf(IsDBNull(dtbHead.Rows(0).Item("ID_REQ")), "", dtbHead.Rows(0).Item("ID_REQ"))
                        eoContabilidadGlobal.ID_RA = IIf(IsDBNull(dtbHead.Rows(0).Item("ID_RA")), "", dtbHead.Rows(0).Item("ID_RA"))
                        eoContabilidadGlobal.ID_RC = IIf(IsDBNull(dtbHead.Rows(0).Item("ID_RC")), "", dtbHead.Rows(0).Item("ID_RC"))
                        eoContabilidadGlobal.PorcTolerancia = IIf(IsDBNull(dtbHead.Rows(0).Item("PorcTolerancia")), 0, dtbHead.Rows(0).Item("PorcTolerancia"))
                        eoContabilidadGlobal.NombreProveedor = IIf(IsDBNull(dtbHead.Rows(0).Item("NombreProveedor")), "", dtbHead.Rows(0).Item("NombreProveedor"))
                        eoContabilidadGlobal.NombreDepto = IIf(IsDBNull(dtbHead.Rows(0).Item("NombreDepto")), "", dtbHead.Rows(0).Item("NombreDepto"))
                        eoContabilidadGlobal.fhaSistema = IIf(IsDBNull(dtbHead.Rows(0).Item("fhaSistema")), Now, dtbHead.Rows(0).Item("fhaSistema"))
                        eoContabilidadGlobal.TopeDePrecios = IIf(IsDBNull(dtbHead.Rows(0).Item("TopeDePrecios")), "", dtbHead.Rows(0).Item("TopeDePrecios"))
                        eoContabilidadGlobal.Contabilizar = IIf(IsDBNull(dtbHead.Rows(0).Item("Contabilizar")), "", dtbHead.Rows(0).Item("Contabilizar"))
                        eoContabilidadGlobal.PreciosConFecha = IIf(IsDBNull(dtbHead.Rows(0).Item("PreciosConFecha")), "", dtbHead.Rows(0).Item("PreciosConFecha"))
                        eoContabilidadGlobal.ID_OCS = IIf(IsDBNull(dtbHead.Rows(0).Item("ID_OCS")), "", dtbHead.Rows(0).Item("ID_OCS"))
                        eoContabilidadGlobal.ID_OCF = IIf(IsDBNull(dtbHead.Rows(0).Item("ID_OCF")), "", dtbHead.Rows(0).Item("ID_OCF"))
                        eoContabilidadGlobal.ID_OCD = IIf(IsDBNull(dtbHead.Rows(0).Item("ID_OCD")), "", dtbHead.Rows(0).Item("ID_OCD"))
                    End If

                    Return eoContabilidadGlobal

            Catch ex As Exception
                Dim msg As String = String.Format("CLS_ConfigGeneralInfo.GetEntityObject: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function

        ''' <summary>
        ''' Filter-based lookup on an explicit connection. Filtro follows the same rules as in the
        ''' system-connection overload, and the returned object is blank when nothing matches.
        ''' </summary>
        Public Function GetEntityObject(ByVal Filtro As String, ByVal ConnString As String) As CLS_ConfigGeneralInfo
            Try
                Dim header As String = GetHeaderTableName(CLS_ConfigGeneralDAL.BookName, ConnString)
                ' The string "0" only fills the {1} placeholder, so the SQL text matches the
                ' system-connection filter overload exactly.
                Dim dtbHead As DataTable = SqlHelper.ExecuteDatatable(String.Format("Select * from {0} where num_doc > {1} and {2}", header, "0", Filtro), ConnString)
                Dim eoContabilidadGlobal = New CLS_ConfigGeneralInfo
                    ' As in the other overloads, only row 0 is copied, and any extra matching rows
                    ' are ignored.
                    If Not (dtbHead Is Nothing) AndAlso dtbHead.Rows.Count > 0 Then
                        eoContabilidadGlobal.Id = IIf(IsDBNull(dtbHead.Rows(0).Item("Num_Doc")), 0, dtbHead.Rows(0).Item("Num_Doc"))
                        eoContabilidadGlobal.NomEmpresa = IIf(IsDBNull(dtbHead.Rows(0).Item("NomEmpresa")), "", dtbHead.Rows(0).Item("NomEmpresa"))
                        eoContabilidadGlobal.ProvAjuste = IIf(IsDBNull(dtbHead.Rows(0).Item("ProvAjuste")), "", dtbHead.Rows(0).Item("ProvAjuste"))
                        eoContabilidadGlobal.DeptoAjustes = IIf(IsDBNull(dtbHead.Rows(0).Item("DeptoAjustes")), "", dtbHead.Rows(0).Item("DeptoAjustes"))
                        eoContabilidadGlobal.ID_OC = IIf(IsDBNull(dtbHead.Rows(0).Item("ID_OC")), "", dtbHead.Rows(0).Item("ID_OC"))
                        eoContabilidadGlobal.ID_SUR = IIf(IsDBNull(dtbHead.Rows(0).Item("ID_SUR")), "", dtbHead.Rows(0).Item("ID_SUR"))
                        eoContabilidadGlobal.ID_REQ = IIf(IsDBNull(dtbHead.Rows(0).Item("ID_REQ")), "", dtbHead.Rows(0).Item("ID_REQ"))
                        eoContabilidadGlobal.ID_RA = IIf(IsDBNull(dtbHead.Rows(0).Item("ID_RA")), "", dtbHead.Rows(0).Item("ID_RA"))
                        eoContabilidadGlobal.ID_RC = IIf(IsDBNull(dtbHead.Rows(0).Item("ID_RC")), "", dtbHead.Rows(0).Item("ID_RC"))
                        eoContabilidadGlobal.PorcTolerancia = IIf(IsDBNull(dtbHead.Rows(0).Item("PorcTolerancia")), 0, dtbHead.Rows(0).Item("PorcTolerancia"))
                        eoContabilidadGlobal.NombreProveedor = IIf(IsDBNull(dtbHead.Rows(0).Item("NombreProveedor")), "", dtbHead.Rows(0).Item("NombreProveedor"))
                        eoContabilidadGlobal.NombreDepto = IIf(IsDBNull(dtbHead.Rows(0).Item("NombreDepto")), "", dtbHead.Rows(0).Item("NombreDepto"))
                        eoContabilidadGlobal.fhaSistema = IIf(IsDBNull(dtbHead.Rows(0).Item("fhaSistema")), Now, dtbHead.Rows(0).Item("fhaSistema"))
                        eoContabilidadGlobal.TopeDePrecios = IIf(IsDBNull(dtbHead.Rows(0).Item("TopeDePrecios")), "", dtbHead.Rows(0).Item("TopeDePrecios"))
                        eoContabilidadGlobal.Contabilizar = IIf(IsDBNull(dtbHead.Rows(0).Item("Contabilizar")), "", dtbHead.Rows(0).Item("Contabilizar"))
                        eoContabilidadGlobal.PreciosConFecha = IIf(IsDBNull(dtbHead.Rows(0).Item("PreciosConFecha")), "", dtbHead.Rows(0).Item("PreciosConFecha"))
                        eoContabilidadGlobal.ID_OCS = IIf(IsDBNull(dtbHead.Rows(0).Item("ID_OCS")), "", dtbHead.Rows(0).Item("ID_OCS"))
                        eoContabilidadGlobal.ID_OCF = IIf(IsDBNull(dtbHead.Rows(0).Item("ID_OCF")), "", dtbHead.Rows(0).Item("ID_OCF"))
                        eoContabilidadGlobal.ID_OCD = IIf(IsDBNull(dtbHead.Rows(0).Item("ID_OCD")), "", dtbHead.Rows(0).Item("ID_OCD"))
                    End If

                    Return eoContabilidadGlobal
            Catch ex As Exception
                Dim msg As String = String.Format("CLS_ConfigGeneralInfo.GetEntityObject: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function

        ''' <param name="EntityObject">Entidad a almacenar</param>
        Public Function Insert(ByVal EntityObject As CLS_ConfigGeneralInfo) As Integer

            ' Adds a new record through InsertinBook on the system connection and returns the
            ' Integer that call returns. The Nothing check below throws inside this Try, so the
            ' caller receives the wrapped message "CLS_ConfigGeneralInfo.Insert: No recibí el
            ' parámetro de Config General."
            Try
                If EntityObject IsNot Nothing Then
                    ' Each CLS_FieldValues pairs a column name with the property value and a
                    ' FieldType, and the names must match the header table's columns exactly.
                    ' Unlike in Update, Num_Doc is left out, so this object does not supply the
                    ' document number on insert.
                    Dim listParam As New List(Of CLS_FieldValues)
                    With EntityObject
                        listParam.Add(New CLS_FieldValues("NomEmpresa", .NomEmpresa, FieldType.FieldType_String))
                        listParam.Add(New CLS_FieldValues("ProvAjuste", .ProvAjuste, FieldType.FieldType_String))
                        listParam.Add(New CLS_FieldValues("DeptoAjustes", .DeptoAjustes, FieldType.FieldType_String))
                        listParam.Add(New CLS_FieldValues("ID_OC", .ID_OC, FieldType.FieldType_String))
                        listParam.Add(New CLS_FieldValues("ID_REQ", .ID_REQ, FieldType.FieldType_String))
                        listParam.Add(New CLS_FieldValues("ID_RA", .ID_RA, FieldType.FieldType_String))
                        listParam.Add(New CLS_FieldValues("ID_RC", .ID_RC, FieldType.FieldType_String))
                        listParam.Add(New CLS_FieldValues("ID_SUR", .ID_SUR, FieldType.FieldType_String))
                        ' PorcTolerancia and fhaSistema are the only entries tagged as number and
                        ' date. Every other column goes as FieldType_String, the same columns that
                        ' read back as "" when null.
                        listParam.Add(New CLS_FieldValues("PorcTolerancia", .PorcTolerancia, FieldType.FieldType_Number))
                        listParam.Add(New CLS_FieldValues("NombreProveedor", .NombreProveedor, FieldType.FieldType_String))
                        listParam.Add(New CLS_FieldValues("NombreDepto", .NombreDepto, FieldType.FieldType_String))
                        ' fhaSistema is sent as the object holds it. If the object came from
                        ' GetEntityObject with a null column, it already holds the read-time Now.
                        listParam.Add(New CLS_FieldValues("fhaSistema", .fhaSistema, FieldType.FieldType_Date))
                        listParam.Add(New CLS_FieldValues("TopeDePrecios", .TopeDePrecios, FieldType.FieldType_String))
                        listParam.Add(New CLS_FieldValues("Contabilizar", .Contabilizar, FieldType.FieldType_String))
                        listParam.Add(New CLS_FieldValues("PreciosConFecha", .PreciosConFecha, FieldType.FieldType_String))
                        listParam.Add(New CLS_FieldValues("ID_OCS", .ID_OCS, FieldType.FieldType_String))
                        listParam.Add(New CLS_FieldValues("ID_OCF", .ID_OCF, FieldType.FieldType_String))
                        listParam.Add(New CLS_FieldValues("ID_OCD", .ID_OCD, FieldType.FieldType_String))
                    End With
                    ' InsertinBook receives BookName, the same key GetEntityObject passes to
                    ' GetHeaderTableName, so changing BookName moves reads and writes together.
                    Return InsertinBook(CLS_ConfigGeneralDAL.BookName, listParam, Nothing, CONFIG.SystemConnectionString)
                Else
                    Throw New Exception("No recibí el parámetro de Config General.")
                End If
            Catch ex As Exception
                ' Catches both errors raised by InsertinBook and the null-argument exception
                ' above, writes the prefixed message to the console and rethrows it as a plain
                ' Exception.
                Dim msg As String = String.Format("CLS_ConfigGeneralInfo.Insert: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try

        End Function
        ''' <summary>
        ''' Same insert as above, but InsertinBook runs against ConnString. The field list here must
        ''' stay identical to the one in the system-connection overload.
        ''' </summary>
        Public Function Insert(ByVal EntityObject As CLS_ConfigGeneralInfo, ByVal ConnString As String) As Integer

            Try
                If EntityObject IsNot Nothing Then
                    Dim listParam As New List(Of CLS_FieldValues)
                    With EntityObject
                        listParam.Add(New CLS_FieldValues("NomEmpresa", .NomEmpresa, FieldType.FieldType_String))
                        listParam.Add(New CLS_FieldValues("ProvAjuste", .ProvAjuste, FieldType.FieldType_String))
                        listParam.Add(New CLS_FieldValues("DeptoAjustes", .DeptoAjustes, FieldType.FieldType_String))
                        listParam.Add(New CLS_FieldValues("ID_OC", .ID_OC, FieldType.FieldType_String))
                        listParam.Add(New CLS_FieldValues("ID_REQ", .ID_REQ, FieldType.FieldType_String))
                        listParam.Add(New CLS_FieldValues("ID_RA", .ID_RA, FieldType.FieldType_String))
                        listParam.Add(New CLS_FieldValues("ID_RC", .ID_RC, FieldType.FieldType_String))
                        listParam.Add(New CLS_FieldValues("ID_SUR", .ID_SUR, FieldType.FieldType_String))
                        listParam.Add(New CLS_FieldValues("PorcTolerancia", .PorcTolerancia, FieldType.FieldType_Number))
                        listParam.Add(New CLS_FieldValues("NombreProveedor", .NombreProveedor, FieldType.FieldType_String))
                        listParam.Add(New CLS_FieldValues("NombreDepto", .NombreDepto, FieldType.FieldType_String))
                        listParam.Add(New CLS_FieldValues("fhaSistema", .fhaSistema, FieldType.FieldType_Date))
                        listParam.Add(New CLS_FieldValues("TopeDePrecios", .TopeDePrecios, FieldType.FieldType_String))
                        listParam.Add(New CLS_FieldValues("Contabilizar", .Contabilizar, FieldType.FieldType_String))
                        listParam.Add(New CLS_FieldValues("PreciosConFecha", .PreciosConFecha, FieldType.FieldType_String))
                        listParam.Add(New CLS_FieldValues("ID_OCS", .ID_OCS, FieldType.FieldType_String))
                        listParam.Add(New CLS_FieldValues("ID_OCF", .ID_OCF, FieldType.FieldType_String))
                        listParam.Add(New CLS_FieldValues("ID_OCD", .ID_OCD, FieldType.FieldType_String))
                    End With
                    Return InsertinBook(CLS_ConfigGeneralDAL.BookName, listParam, Nothing, ConnString)
                Else
                    Throw New Exception("No recibí el parámetro de Config General.")
                End If
            Catch ex As Exception
                Dim msg As String = String.Format("CLS_ConfigGeneralInfo.Insert: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try

        End Function


        ''' <summary>
        ''' Updates the record identified by EntityObject.Id through UpdateinBook on the system
        ''' connection and returns that call's Integer result. Every mapped column is sent, not just
        ''' changed ones, so the object should be fully populated, typically via GetEntityObject,
        ''' before it is passed here.
        ''' </summary>
        Public Function Update(ByVal EntityObject As CLS_ConfigGeneralInfo) As Integer

            Try
                If EntityObject IsNot Nothing Then
                    ' The outer and inner With blocks refer to the same object, and the outer one
                    ' is what lets the return statement below read .Id.
                    With EntityObject
                        Dim listParam As New List(Of CLS_FieldValues)
                        With EntityObject
                            ' Unlike Insert, Num_Doc is included in the list, taken from Id, which
                            ' GetEntityObject fills from the Num_Doc column and sets to 0 when
                            ' that column is null.
                            listParam.Add(New CLS_FieldValues("Num_Doc", .Id, FieldType.FieldType_Number))
                            listParam.Add(New CLS_FieldValues("NomEmpresa", .NomEmpresa, FieldType.FieldType_String))
                            listParam.Add(New CLS_FieldValues("ProvAjuste", .ProvAjuste, FieldType.FieldType_String))
                            listParam.Add(New CLS_FieldValues("DeptoAjustes", .DeptoAjustes, FieldType.FieldType_String))
                            listParam.Add(New CLS_FieldValues("ID_OC", .ID_OC, FieldType.FieldType_String))
                            listParam.Add(New CLS_FieldValues("ID_REQ", .ID_REQ, FieldType.FieldType_String))
                            listParam.Add(New CLS_FieldValues("ID_RA", .ID_RA, FieldType.FieldType_String))
                            listParam.Add(New CLS_FieldValues("ID_RC", .ID_RC, FieldType.FieldType_String))
                            listParam.Add(New CLS_FieldValues("ID_SUR", .ID_SUR, FieldType.FieldType_String))
                            listParam.Add(New CLS_FieldValues("PorcTolerancia", .PorcTolerancia, FieldType.FieldType_Number))
                            listParam.Add(New CLS_FieldValues("NombreProveedor", .NombreProveedor, FieldType.FieldType_String))
                            listParam.Add(New CLS_FieldValues("NombreDepto", .NombreDepto, FieldType.FieldType_String))
                            listParam.Add(New CLS_FieldValues("fhaSistema", .fhaSistema, FieldType.FieldType_Date))
                            listParam.Add(New CLS_FieldValues("TopeDePrecios", .TopeDePrecios, FieldType.FieldType_String))
                            listParam.Add(New CLS_FieldValues("Contabilizar", .Contabilizar, FieldType.FieldType_String))
                            listParam.Add(New CLS_FieldValues("PreciosConFecha", .PreciosConFecha, FieldType.FieldType_String))
                            listParam.Add(New CLS_FieldValues("ID_OCS", .ID_OCS, FieldType.FieldType_String))
                            listParam.Add(New CLS_FieldValues("ID_OCF", .ID_OCF, FieldType.FieldType_String))
                            listParam.Add(New CLS_FieldValues("ID_OCD", .ID_OCD, FieldType.FieldType_String))
                        End With

                        ' .Id is passed both inside the field list and as a separate argument to
                        ' UpdateinBook, so both always carry the same value.
                        Return UpdateinBook(CLS_ConfigGeneralDAL.BookName, listParam, Nothing, .Id, CONFIG.SystemConnectionString)
                    End With
                Else
                    ' A Nothing argument throws this message, which the Catch below rewraps as
                    ' "CLS_ConfigGeneralInfo.Update: No recibí el parámetro de Departamento."
                    Throw New Exception("No recibí el parámetro de Departamento.")
                End If

            Catch ex As Exception
                Dim msg As String = String.Format("CLS_ConfigGeneralInfo.Update: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try

        End Function
        ''' <summary>
        ''' Same update as above on ConnString. Id must identify a record in that database, since
        ''' UpdateinBook receives both the field list and the Id with that connection.
        ''' </summary>
        Public Function Update(ByVal EntityObject As CLS_ConfigGeneralInfo, ByVal ConnString As String) As Integer

            Try
                If EntityObject IsNot Nothing Then
                    With EntityObject
                        Dim listParam As New List(Of CLS_FieldValues)
                        With EntityObject
                            listParam.Add(New CLS_FieldValues("Num_Doc", .Id, FieldType.FieldType_Number))
                            listParam.Add(New CLS_FieldValues("NomEmpresa", .NomEmpresa, FieldType.FieldType_String))
                            listParam.Add(New CLS_FieldValues("ProvAjuste", .ProvAjuste, FieldType.FieldType_String))
                            listParam.Add(New CLS_FieldValues("DeptoAjustes", .DeptoAjustes, FieldType.FieldType_String))
                            listParam.Add(New CLS_FieldValues("ID_OC", .ID_OC, FieldType.FieldType_String))
                            listParam.Add(New CLS_FieldValues("ID_REQ", .ID_REQ, FieldType.FieldType_String))
                            listParam.Add(New CLS_FieldValues("ID_RA", .ID_RA, FieldType.FieldType_String))
                            listParam.Add(New CLS_FieldValues("ID_RC", .ID_RC, FieldType.FieldType_String))
                            listParam.Add(New CLS_FieldValues("ID_SUR", .ID_SUR, FieldType.FieldType_String))
                            listParam.Add(New CLS_FieldValues("PorcTolerancia", .PorcTolerancia, FieldType.FieldType_Number))
                            listParam.Add(New CLS_FieldValues("NombreProveedor", .NombreProveedor, FieldType.FieldType_String))
                            listParam.Add(New CLS_FieldValues("NombreDepto", .NombreDepto, FieldType.FieldType_String))
                            listParam.Add(New CLS_FieldValues("fhaSistema", .fhaSistema, FieldType.FieldType_Date))
                            listParam.Add(New CLS_FieldValues("TopeDePrecios", .TopeDePrecios, FieldType.FieldType_String))
                            listParam.Add(New CLS_FieldValues("Contabilizar", .Contabilizar, FieldType.FieldType_String))
                            listParam.Add(New CLS_FieldValues("PreciosConFecha", .PreciosConFecha, FieldType.FieldType_String))
                            listParam.Add(New CLS_FieldValues("ID_OCS", .ID_OCS, FieldType.FieldType_String))
                            listParam.Add(New CLS_FieldValues("ID_OCF", .ID_OCF, FieldType.FieldType_String))
                            listParam.Add(New CLS_FieldValues("ID_OCD", .ID_OCD, FieldType.FieldType_String))
                        End With

                        Return UpdateinBook(CLS_ConfigGeneralDAL.BookName, listParam, Nothing, .Id, ConnString)
                    End With
                Else
                    Throw New Exception("No recibí el parámetro de Departamento.")
                End If

            Catch ex As Exception
                ' Writes to the console and rethrows with the Update prefix, exactly as the
                ' system-connection overload does.
                Dim msg As String = String.Format("CLS_ConfigGeneralInfo.Update: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try

        End Function

    End Class

End Namespace

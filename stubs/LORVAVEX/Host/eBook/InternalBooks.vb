' Stand-in for the maker's eBook internal books (CoreFoundation.eBook InternalBooks: alerts, integrators with their tabs
' and subsets, schedules, subset buttons, active users, book special events; not available here): plain storage in
' MariaDB, only the members the project calls. Each is found again by the key its caller looks it up with.
Imports LORVAVEX.HostStandIn
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

    ''' <summary>A dated alert the host shows (e.g. "FECHA DE INVENTARIOS").</summary>
    Public Class CLS_AlertasConfigInfo
        Public Property Id As Integer
        Public Property Titulo As String = ""
        Public Property Activo As Integer
        Public Property Valor As String = ""
        Public Property IdProceso As Integer
    End Class

    ''' <summary>A window that groups a book's record with tabs of related books, subsets and a schedule.</summary>
    Public Class CLS_IntegradorConfigInfo
        Public Property Id As Integer
        Public Property Clave As String = ""
        Public Property Nombre As String = ""
        Public Property Descripcion As String = ""
        Public Property BookId As Integer
        Public Property ScheduleId As Integer
        Public Property UsarAgenda As Boolean
    End Class

    ''' <summary>A tab of an integrator: a related book joined to the main record.</summary>
    Public Class CLS_IntegradorPestanasInfo

        Public Enum eRelationType
            ParentSon = 0
            OneToOne = 1
        End Enum

        Public Property Id As Integer
        Public Property IdConfiguracion As Integer
        Public Property BookId As Integer
        Public Property OrderIndex As Integer
        Public Property PageName As String = ""
        Public Property PageDescription As String = ""
        Public Property RelationFieldName As String = ""
        Public Property RelationType As eRelationType
    End Class

    ''' <summary>A subset shown inside an integrator.</summary>
    Public Class CLS_SubConjuntosIntegradorInfo
        Public Property Id As Integer
        Public Property IntegradorId As Integer
        Public Property SubconjuntoId As Integer
        Public Property SubconjuntoName As String = ""
    End Class

    ''' <summary>A schedule (agenda) over a book.</summary>
    Public Class CLS_ScheduleConfigInfo
        Public Property Id As Integer
        Public Property Code As String = ""
        Public Property Name As String = ""
        Public Property Description As String = ""
        Public Property BookId As Integer
        Public Property Help1Id As Integer
    End Class

    ''' <summary>A user connected to the host.</summary>
    Public Class CLS_ActiveUsersEntity
        Public Property UsuarioActivo As String = ""
        Public Property FechaDeInicio As DateTime
    End Class

    ''' <summary>The book events a delegate can be attached to (rows of the BookSpecialEvent book).</summary>
    Public Class BookSpecialEventInfo
        Public Enum eEventType
            OnLoad = 1
            OnValidate = 2
            OnNew = 3
            AfterValidate = 4
            AfterDelete = 5
            DisableBook = 6
            AllowEditBook = 7
        End Enum
    End Class

End Namespace

Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks

    Public Class CLS_AlertasConfigBAL

        ''' <summary>Id of the alert with this title, 0 when there is none.</summary>
        Public Function GetId(ByVal Titulo As String) As Integer
            Db.Ensure("dbalertas")
            Return Db.AsInt(Db.Scalar("SELECT id FROM dbalertas WHERE titulo = @t ORDER BY id LIMIT 1", "@t", Titulo))
        End Function

        Public Function Save(ByVal Info As CLS_AlertasConfigInfo) As Integer
            Db.Ensure("dbalertas")
            Dim args As Object() = {"@t", Info.Titulo, "@a", Info.Activo, "@v", Info.Valor, "@p", Info.IdProceso, "@id", Info.Id}
            If Info.Id > 0 Then
                Db.NonQuery("UPDATE dbalertas SET titulo = @t, activo = @a, valor = @v, id_proceso = @p WHERE id = @id", args)
            Else
                Info.Id = Db.Insert("INSERT INTO dbalertas (titulo, activo, valor, id_proceso) VALUES (@t, @a, @v, @p)", args)
            End If
            Return Info.Id
        End Function

    End Class

    Public Class CLS_IntegradorConfigBAL

        ''' <summary>The integrator with this key (Clave), or Nothing.</summary>
        Public Function GetEntityObject(ByVal Clave As String) As CLS_IntegradorConfigInfo
            Db.Ensure("dbintegradores")
            Dim dt As DataTable = Db.Table("SELECT * FROM dbintegradores WHERE clave = @c ORDER BY id LIMIT 1", "@c", Clave)
            If dt.Rows.Count = 0 Then Return Nothing
            Dim r As DataRow = dt.Rows(0)
            Return New CLS_IntegradorConfigInfo With {
                .Id = Db.AsInt(r("id")), .Clave = Db.AsStr(r("clave")), .Nombre = Db.AsStr(r("nombre")),
                .Descripcion = Db.AsStr(r("descripcion")), .BookId = Db.AsInt(r("book_id")),
                .ScheduleId = Db.AsInt(r("schedule_id")), .UsarAgenda = Db.AsBool(r("usar_agenda"))}
        End Function

        Public Function Save(ByVal Info As CLS_IntegradorConfigInfo) As Integer
            Db.Ensure("dbintegradores")
            Dim args As Object() = {"@c", Info.Clave, "@n", Info.Nombre, "@d", Info.Descripcion, "@b", Info.BookId,
                                    "@s", Info.ScheduleId, "@u", Info.UsarAgenda, "@id", Info.Id}
            If Info.Id > 0 Then
                Db.NonQuery("UPDATE dbintegradores SET clave = @c, nombre = @n, descripcion = @d, book_id = @b, schedule_id = @s, " &
                            "usar_agenda = @u WHERE id = @id", args)
            Else
                Info.Id = Db.Insert("INSERT INTO dbintegradores (clave, nombre, descripcion, book_id, schedule_id, usar_agenda) " &
                                    "VALUES (@c, @n, @d, @b, @s, @u)", args)
            End If
            Return Info.Id
        End Function

    End Class

    Public Class CLS_IntegradorPestanasBAL

        ''' <summary>The tabs matching the criteria that are set (integrator, book, name).</summary>
        Public Function FindBy(ByVal Criteria As CLS_IntegradorPestanasInfo) As List(Of CLS_IntegradorPestanasInfo)
            Db.Ensure("dbintegrador_pestanas")
            Dim where As New System.Text.StringBuilder("WHERE 1 = 1")
            Dim args As New List(Of Object)
            Db.AddCriterion(where, args, "id", Criteria.Id)
            Db.AddCriterion(where, args, "id_configuracion", Criteria.IdConfiguracion)
            Db.AddCriterion(where, args, "book_id", Criteria.BookId)
            Db.AddCriterion(where, args, "page_name", Criteria.PageName)
            Dim result As New List(Of CLS_IntegradorPestanasInfo)
            For Each r As DataRow In Db.Table("SELECT * FROM dbintegrador_pestanas " & where.ToString & " ORDER BY id", args.ToArray).Rows
                result.Add(New CLS_IntegradorPestanasInfo With {
                    .Id = Db.AsInt(r("id")), .IdConfiguracion = Db.AsInt(r("id_configuracion")), .BookId = Db.AsInt(r("book_id")),
                    .OrderIndex = Db.AsInt(r("order_index")), .PageName = Db.AsStr(r("page_name")),
                    .PageDescription = Db.AsStr(r("page_description")), .RelationFieldName = Db.AsStr(r("relation_field_name")),
                    .RelationType = CType(Db.AsInt(r("relation_type")), CLS_IntegradorPestanasInfo.eRelationType)})
            Next
            Return result
        End Function

        Public Function Save(ByVal Info As CLS_IntegradorPestanasInfo) As Integer
            Db.Ensure("dbintegrador_pestanas")
            Dim args As Object() = {"@c", Info.IdConfiguracion, "@b", Info.BookId, "@o", Info.OrderIndex, "@n", Info.PageName,
                                    "@d", Info.PageDescription, "@f", Info.RelationFieldName, "@t", CInt(Info.RelationType), "@id", Info.Id}
            If Info.Id > 0 Then
                Db.NonQuery("UPDATE dbintegrador_pestanas SET id_configuracion = @c, book_id = @b, order_index = @o, page_name = @n, " &
                            "page_description = @d, relation_field_name = @f, relation_type = @t WHERE id = @id", args)
            Else
                Info.Id = Db.Insert("INSERT INTO dbintegrador_pestanas (id_configuracion, book_id, order_index, page_name, page_description, " &
                                    "relation_field_name, relation_type) VALUES (@c, @b, @o, @n, @d, @f, @t)", args)
            End If
            Return Info.Id
        End Function

    End Class

    Public Class CLS_SubConjuntosIntegradorBAL

        Public Function Save(ByVal Info As CLS_SubConjuntosIntegradorInfo) As Integer
            Db.Ensure("dbintegrador_subconjuntos")
            Dim args As Object() = {"@i", Info.IntegradorId, "@s", Info.SubconjuntoId, "@n", Info.SubconjuntoName, "@id", Info.Id}
            If Info.Id > 0 Then
                Db.NonQuery("UPDATE dbintegrador_subconjuntos SET integrador_id = @i, subconjunto_id = @s, subconjunto_name = @n WHERE id = @id", args)
            Else
                Info.Id = Db.Insert("INSERT INTO dbintegrador_subconjuntos (integrador_id, subconjunto_id, subconjunto_name) VALUES (@i, @s, @n)", args)
            End If
            Return Info.Id
        End Function

    End Class

    Public Class CLS_ScheduleConfigBAL

        ''' <summary>The schedule with this code, or Nothing.</summary>
        Public Function GetScheduleConfig(ByVal Code As String) As CLS_ScheduleConfigInfo
            Db.Ensure("dbschedules")
            Dim dt As DataTable = Db.Table("SELECT * FROM dbschedules WHERE code = @c ORDER BY id LIMIT 1", "@c", Code)
            If dt.Rows.Count = 0 Then Return Nothing
            Dim r As DataRow = dt.Rows(0)
            Return New CLS_ScheduleConfigInfo With {
                .Id = Db.AsInt(r("id")), .Code = Db.AsStr(r("code")), .Name = Db.AsStr(r("name")),
                .Description = Db.AsStr(r("description")), .BookId = Db.AsInt(r("book_id")), .Help1Id = Db.AsInt(r("help1_id"))}
        End Function

        Public Function Save(ByVal Info As CLS_ScheduleConfigInfo) As Integer
            Db.Ensure("dbschedules")
            Dim args As Object() = {"@c", Info.Code, "@n", Info.Name, "@d", Info.Description, "@b", Info.BookId, "@h", Info.Help1Id, "@id", Info.Id}
            If Info.Id > 0 Then
                Db.NonQuery("UPDATE dbschedules SET code = @c, name = @n, description = @d, book_id = @b, help1_id = @h WHERE id = @id", args)
            Else
                Info.Id = Db.Insert("INSERT INTO dbschedules (code, name, description, book_id, help1_id) VALUES (@c, @n, @d, @b, @h)", args)
            End If
            Return Info.Id
        End Function

    End Class

    Public Class CLS_ActiveUsersBAL

        ''' <summary>The users the host has registered as connected (dbactive_users).</summary>
        Public Function GetEntityObjects() As List(Of CLS_ActiveUsersEntity)
            Db.Ensure("dbactive_users")
            Dim result As New List(Of CLS_ActiveUsersEntity)
            For Each r As DataRow In Db.Table("SELECT * FROM dbactive_users ORDER BY id").Rows
                result.Add(New CLS_ActiveUsersEntity With {
                    .UsuarioActivo = Db.AsStr(r("usuario")),
                    .FechaDeInicio = If(IsDBNull(r("fecha_inicio")), DateTime.MinValue, CDate(r("fecha_inicio")))})
            Next
            Return result
        End Function

    End Class

    ''' <summary>The framework book that holds each book's special events (created by the book engine).</summary>
    Public Class CLS_BookSpecialEvent
        Public ReadOnly Property BookName As String
            Get
                Return "BookSpecialEvent"
            End Get
        End Property
    End Class

End Namespace

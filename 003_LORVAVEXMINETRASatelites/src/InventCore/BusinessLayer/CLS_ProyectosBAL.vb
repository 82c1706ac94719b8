Imports LORVAVEX.MINETRA.Satelites.InventCore.DataLayer
Imports LORVAVEX.MINETRA.Satelites.InventCore.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer

Namespace InventCore.BusinessLayer
    ''' <summary>
    ''' Business layer for INV_Proyectos, the copy of this machine's project list that warehouses
    ''' (ProyectoID) and the purchasing project of the general configuration point to. Clave holds the
    ''' project Id.
    ''' </summary>
    Public Class CLS_ProyectosBAL
        Public Const BookName As String = CLS_ProyectosDAL.BookName

        Private m_EntityObjectDAL As New CLS_ProyectosDAL

        Public Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
            Try
                Dim Fields As New CLS_Template_Field_Collection
                Fields.Add(Campo("Clave", "Clave", "TEXTO", 1, True, True))
                Fields.Add(Campo("Descripcion", "Descripción", "TEXTO", 2, True, False, 100, 400))
                Return Estructura(AssemblyName, BookName, "Proyectos Inventario", Fields)
            Catch ex As Exception
                Throw New Exception(String.Format("CLS_ProyectosBAL.GetBookStructure: {0}", ex.Message), ex)
            End Try
        End Function

        Public Function GetEntityObject(ByVal Num_Doc As Integer) As CLS_ProyectosInfo
            Try
                Return m_EntityObjectDAL.GetEntityObject(Num_Doc)
            Catch ex As Exception
                Dim texto As String = String.Format("CLS_ProyectosBAL.GetEntityObject: {0}", ex.Message)
                Console.WriteLine(texto)
                Throw New Exception(texto)
            End Try
        End Function

        Public Function GetHelp_Proyectos() As Integer
            Return Ayuda(BookName, "Clave", "Descripcion")
        End Function

        Public Function GetBinding(ByVal FieldName As String, ByVal FieldDescription As String) As Integer
            Return Enlace(BookName, FieldName, FieldDescription)
        End Function

        ''' <summary>
        ''' Reloads the book from the project list on every check: the table is emptied and its
        ''' folio restarted, then the projects are inserted in Id order, so num_doc follows the
        ''' project Ids when they run from 1.
        ''' </summary>
        Public Sub InsertaRegistrosDefault()
            Try
                Dim Projects As List(Of CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo) = New CoreFoundation.Chk_Net.BusinessLayer.CLS_Project().DeserializeProjects()
                If Projects Is Nothing OrElse m_EntityObjectDAL.Truncate() = 0 Then Exit Sub
                For Each Project As CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo In Projects.OrderBy(Function(p) p.Id)
                    m_EntityObjectDAL.Insert(New CLS_ProyectosInfo With {.Clave = Project.Id.ToString, .Descripcion = Project.Name})
                Next
            Catch ex As Exception
                Dim texto As String = String.Format("CLS_ProyectosBAL.InsertaRegistrosDefault: {0}", ex.Message)
                Console.WriteLine(texto)
                Throw New Exception(texto)
            End Try
        End Sub
    End Class
End Namespace

' Extends the platform's product business layer with a save overload and a replication step that
' take an explicitly given database. Save and GetEntityObject delegate to a product data-layer
' object. ReplicateToInvet first reads the general configuration record and, only when its
' warehouse type is 1, copies one product to the system database of every project linked to a
' warehouse. It matches warehouses to projects the same way as the entry/exit replication.
Imports LORVAVEX.MINETRA.CoreFoundation.Catalogo

Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.InventCore.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.DefaultBooks

Namespace InventCore.BusinessLayer
    Public Class CLS_eProductBAL
        Inherits CoreFoundation.eBOOK.BusinessLayer.DefaultBooks.CLS_ProductBAL
        ''' <summary>
        ''' Data-layer instance used by the Save overload; GetEntityObject and ReplicateToInvet
        ''' create their own.
        ''' </summary>
        Private m_EntityObjectDAL As New CLS_eProductDAL
        ''' <summary>
        ''' Overloads the inherited save so the caller chooses the connection string; Id 0 inserts
        ''' and returns the new Id, and any other Id is updated and returned after conversion to
        ''' Integer.
        ''' </summary>
        Public Overloads Function Save(ByVal EntityObject As CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_ProductInfo, ByVal ConnString As String) As Integer
            Dim RegId As Integer = 0
            Try
                If EntityObject IsNot Nothing Then
                    With EntityObject
                        If .Id = 0 Then
                            RegId = m_EntityObjectDAL.Insert(EntityObject, ConnString)
                        Else
                            m_EntityObjectDAL.Update(EntityObject, ConnString)
                            RegId = CInt(.Id)
                        End If
                    End With
                    Return RegId
                Else
                    Throw New Exception("No recibí el parámetro correcto para guardar los datos.")
                End If
            Catch ex As Exception
                ' Only the message text survives the rewrap; the original exception is not
                ' attached as inner exception.
                Dim strException As String = String.Format("CLS_EstatusBAL.Save: {0}", ex.Message)
                Console.WriteLine(strException)
                Throw New Exception(strException)
            End Try
        End Function
        ''' <exclude/>
        Public Function GetEntityObject(ByVal Filtro As String) As CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_ProductInfo
            ' Passes the filter string unchanged to a new data-layer object and returns what it
            ' finds.
            Try
                Dim EO As New CLS_eProductDAL
                Return EO.GetEntityObject(Filtro)
            Catch ex As Exception
                Dim strException As String = String.Format("CLS_ConfigGeneralInfo.GetEntityObject: {0}", ex.Message)
                Console.WriteLine(strException)
                Throw New Exception(strException)
            End Try
        End Function
        Public Function ReplicateToInvet(Num_Doc As Integer) As Integer
            Dim RegId As Integer = 0
            Try
                Dim ConfGralBAL As New CLS_ConfigGeneralBAL
                ' Settings come from the configuration record with Num_Doc 1; if that lookup
                ' yields Nothing, the property access below throws and the catch rewraps it.
                Dim ConfGral As EntityObjects.CLS_ConfigGeneralInfo = ConfGralBAL.GetEntityObject("Num_Doc = 1")
                ' Replication runs only when TipoAlmacen converts to exactly 1; any other value
                ' returns 0 without touching a project database.
                If CType(ConfGral.TipoAlmacen, Double) = 1 Then
                    Dim m_DAL As New CLS_eProductDAL()
                    Dim Eobj As CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_ProductInfo
                    Dim m_AlmacenDAL As New CLS_AlmacenDAL
                    Dim ChkBal As New CoreFoundation.Chk_Net.BusinessLayer.CLS_Project
                    Dim Projects As List(Of CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo) = ChkBal.DeserializeProjects()
                    Dim Almacenes As DataTable = m_AlmacenDAL.GetEntity()
                    For Each Row As DataRow In Almacenes.Rows
                        Dim ProyectoId As Integer = CType(Row("ProyectoID"), Integer)
                        For Each Project As CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo In Projects
                            If Project.Id = ProyectoId Then
                                Dim ConfNet As PROCNASA.BusinessLayer.CLS_Config99 = ChkBal.GetConnectionStringsObject(Project)
                                ' Num_Doc is widened to Long for the data-layer lookup, and the
                                ' product is read again for each matching project.
                                Eobj = m_DAL.GetEntityObject(CLng(Num_Doc))
                                If Eobj IsNot Nothing Then
                                    m_DAL.Replicate(Eobj, ConfNet.SystemConnectionString)
                                End If
                            End If
                        Next
                    Next
                End If
                ' Returns 0 whether or not anything was replicated; only exceptions signal
                ' failure.
                Return RegId
            Catch ex As Exception
                Dim strException As String = String.Format("CLS_EstatusBAL.ReplicateToInvet: {0}", ex.Message)
                Console.WriteLine(strException)
                Throw New Exception(strException)
            End Try
        End Function
    End Class
End Namespace

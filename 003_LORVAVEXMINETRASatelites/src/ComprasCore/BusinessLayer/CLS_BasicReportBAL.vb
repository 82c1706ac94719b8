Imports LORVAVEX.MINETRA.Satelites.ComprasCore.DataLayer

Namespace ComprasCore.BusinessLayer

    ''' <summary>
    ''' Reportes y procesos básicos de Compras sobre CLS_BasicReportDAL: el registro de los reportes
    ''' (y de sus procedimientos) que hace CHKCOM, el cierre y la apertura del día, el surtido de una
    ''' requisición a almacén y la autorización de una requisición de compra.
    ''' </summary>
    Public Class CLS_BasicReportBAL

        Private m_EntityObjectDAL As New CLS_BasicReportDAL

        ''' <summary>
        ''' COM_DocumentoGeneralID va primero: el libro de documentos y los botones de sus subsets
        ''' lo buscan por nombre.
        ''' </summary>
        Public Sub CreateBasicReports()
            Try
                With m_EntityObjectDAL
                    .DocumentoGeneralCOM_ID()
                    .ConfigGeneral()
                    .GeneraCierreDiaCOM()
                    .GeneraAperturaDiaCOM()
                    .ReqEspeciales()
                    .FormatoRC()
                    .FormatoOC()
                    .OrdenCompraXFecha()
                    .DocumentoGeneralAcuse()
                End With
            Catch ex As Exception
                Dim msg As String = String.Format("CLS_BasicReportBAL.CreateBasicReports: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Sub

        ''' <summary>
        ''' SP_COM_GeneraCierreDia cierra el día de la fecha de sistema de la configuración general
        ''' de Compras, que es la que muestra la ventana.
        ''' </summary>
        Public Function CierreDiaCOM(ByVal Fecha As Date) As Boolean
            Try
                Return m_EntityObjectDAL.ExecuteCierreDiaCOM()
            Catch ex As Exception
                Dim msg As String = String.Format("CLS_BasicReportBAL.CierreDiaCOM: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function

        Public Function AperturaDiaCOM(ByVal Fecha As Date) As Boolean
            Try
                Return m_EntityObjectDAL.ExecuteAperturaCOM(Fecha)
            Catch ex As Exception
                Dim msg As String = String.Format("CLS_BasicReportBAL.AperturaDiaCOM: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function

        Public Function SurteRequisicion(ByVal Num_Doc As Integer) As Integer
            Return m_EntityObjectDAL.ExecuteSurteRequisicion(Num_Doc)
        End Function

        Public Function AutorizaORdenCompra(ByVal Num_Doc As Integer) As Integer
            Return m_EntityObjectDAL.ExecuteAutorizaOrdenCompra(Num_Doc)
        End Function

    End Class

End Namespace

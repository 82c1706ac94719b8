Imports LORVAVEX.MINETRA.Satelites.InventCore.DataLayer

Namespace InventCore.BusinessLayer
    ''' <summary>
    ''' Business layer over CLS_BasicReportDAL: registers the inventory reports with their stored
    ''' procedures and runs the day close, day opening, stock recalculation, warehouse transfer,
    ''' initial physical count and adjustment processes.
    ''' </summary>
    Public Class CLS_BasicReportBAL

        Private m_EntityObjectDAL As CLS_BasicReportDAL

        Public Sub New()
            ' The data layer is created once per instance, and every method below shares it.
            m_EntityObjectDAL = New CLS_BasicReportDAL
        End Sub

        ''' <summary>
        ''' Registers every inventory report. GeneraKardex installs SP_GeneraKardex, which
        ''' GeneraExistencia only calls, so it runs first.
        ''' </summary>
        Public Sub CreateBasicReports()
            ' The registrations run one after another. The first one that throws stops the rest,
            ' and the ones already run are not undone here.
            Try
                With m_EntityObjectDAL
                    .GeneraKardex()
                    .GeneraExistencia()
                    .GeneraExistenciaEx()
                    .ExistenciaXGrupo()
                    .ExistenciaFinal()
                    .GeneraCierreDia()
                    .GeneraAperturaDia()
                    .GeneraRecalculoExistancia()
                    .GeneraPolizaEntrada()
                    .GeneraPolizaSalida()
                    .GeneraArticulosNegativos()
                    .InventarioFisico()
                    .TraspasoAlmacen()
                    .CatalogodeArticulos()
                    .CatalogodeArticulosXGrupo()
                    .CambioDePrecios()
                    .ArtFaltaCapturar()
                    .FormatoInvFisico()
                    .FormatoInventarioFisico()
                    .ConfigGeneral()
                    .TipoDocumento()
                    .DocumentoGeneral()
                    .EntradasySalidas()
                    .EntradasySalidasDet()
                    .EntradasySalidasID()
                    .AnaliticoCXP()
                    .CostoXDepto()
                    .CostoArtXDepto()
                    .CostoArtXDeptoXGrupoDet()
                    .CostoSalidasXTraspaso()
                    .CostoXProveedor()
                    .EntradaXProveedor()
                    .ArticulosLentoMovimiento()
                    .ReposicionStock()
                    .MaximosYMinimos()
                End With
            Catch ex As Exception
                ' Only the message survives the rewrap, prefixed with this method's name, and it
                ' is also written to the console.
                Dim msg As String = String.Format("CLS_BasicReportBAL.CreateBasicReports: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Sub

        ''' <summary>
        ''' Recalculates stock for the month and year of Fecha.
        ''' </summary>
        Public Function RecalculoExistencias(ByVal Fecha As Date) As Boolean
            Try
                ' Only the month and year of Fecha reach the procedure, so any day of the same
                ' month gives the same call; for example, any day in March passes month 3 and that
                ' year.
                Return m_EntityObjectDAL.ExecuteRecalculoExistencia(Fecha.Month, Fecha.Year)
            Catch ex As Exception
                Dim msg As String = String.Format("CLS_BasicReportBAL.RecalculoExistencias: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function

        ''' <summary>
        ''' Closes the inventory day. The procedure closes the system date kept in the general
        ''' configuration, which is the date the form shows.
        ''' </summary>
        Public Function CierreDia(ByVal Fecha As Date) As Boolean
            Try
                ' The Boolean from the data layer is passed through unchanged. Failures are
                ' rewrapped under this method's name, keeping only the message.
                Return m_EntityObjectDAL.ExecuteCierreDia()
            Catch ex As Exception
                Dim msg As String = String.Format("CLS_BasicReportBAL.CierreDia: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function

        Public Function AperturaDia(ByVal Fecha As Date) As Boolean
            Try
                ' Unlike RecalculoExistencias, the full date is passed to the data layer, not just
                ' its month and year.
                Return m_EntityObjectDAL.ExecuteApertura(Fecha)
            Catch ex As Exception
                Dim msg As String = String.Format("CLS_BasicReportBAL.AperturaDia: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function

        Public Function GeneraTraspasoAlmacen(ByVal Num_Doc As Integer) As Integer
            ' There is no Try here or in the two methods below, so data layer exceptions reach the
            ' caller without a method prefix.
            Return m_EntityObjectDAL.GeneraTraspasoAlmacen(Num_Doc)
        End Function

        Public Function GeneraInventFisicoINI() As Boolean
            Return m_EntityObjectDAL.GeneraInventFisicoINI()
        End Function

        Public Function GeneraPolizaAjuste(ByVal Num_Doc As Integer) As Integer
            ' Num_Doc is the physical count document. The active-count subset in
            ' CLS_InventarioFisicoBAL starts this process through invent.exe POLIZAAJUSTE with
            ' that document's number.
            Return m_EntityObjectDAL.GeneraPolizaAjuste(Num_Doc)
        End Function

    End Class
End Namespace

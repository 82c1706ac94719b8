' Stand-in for the maker's licence server client (LORVAVEX.MINETRA.CoreFoundation.CHK_NET.BusinessLayer
' CLS_LicenseServiceProxy; not available here). There is no licence server here: this stand-in ALWAYS refuses.
' No setting, argument or key makes it pass.

Namespace LORVAVEX.MINETRA.CoreFoundation.CHK_NET.BusinessLayer

    Public Class CLS_LicenseServiceProxy

        Private Const Refusal As String = "El servicio de licencias rechazó la solicitud: no hay servidor de licencias disponible."

        ''' <summary>Activates the licence service: always refused.</summary>
        Public Sub LicenseServiceActive()
            Throw New UnauthorizedAccessException(Refusal)
        End Sub

        ''' <summary>A project the licence covers: always refused.</summary>
        Public Function GetProject(ByVal ProjectId As String) As LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo
            Throw New UnauthorizedAccessException(Refusal)
        End Function

    End Class

End Namespace

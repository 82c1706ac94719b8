' Stand-in for the maker's data-object base class (LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.DataAccess
' CLS_BaseDataObject; not available here): only the member its heirs use.

Namespace LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.DataAccess

    Public Class CLS_BaseDataObject

        Private m_ConnectionString As String

        ''' <summary>The database the object works on: the system database unless set.</summary>
        Public Property ConnectionString As String
            Get
                If String.IsNullOrEmpty(m_ConnectionString) Then Return LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString
                Return m_ConnectionString
            End Get
            Set(ByVal value As String)
                m_ConnectionString = value
            End Set
        End Property

    End Class

End Namespace

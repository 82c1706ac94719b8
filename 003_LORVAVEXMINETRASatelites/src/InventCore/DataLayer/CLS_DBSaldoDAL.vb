' Holds only name constants for the INV_Saldos book: its header and detail table names and its
' binding and subset names. The class defines no data-access methods of its own.
Imports LORVAVEX.MINETRA.CoreFoundation.Common
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Common.EnterpriseApplication
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums
Imports LORVAVEX.MINETRA.Satelites.InventCore.EntityObjects

Namespace InventCore.DataLayer
Public Class CLS_DBSaldoDAL

    Public Const BookName As String = "INV_Saldos"
    Public Const HeaderTableName As String = "INV_SaldosENC"
    Public Const DetailTableName As String = "INV_SaldosDET"

    Public Const BindingName As String = "Binding-INV_Saldos"
    Public Const SubSetName As String = "SubSet-INV_Saldos"

End Class
End Namespace

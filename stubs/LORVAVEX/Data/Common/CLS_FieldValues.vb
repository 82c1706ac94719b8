' Stand-in for LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer CLS_FieldValues of the maker's
' framework (not available here): only the members the project calls.

Namespace LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer

    ''' <summary>One column and its value for InsertinBook / UpdateinBook.</summary>
    Public Class CLS_FieldValues
        Public Property FieldName As String
        Public Property Value As Object
        Public Property FieldType As LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer.ModEnums.FieldType = LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer.ModEnums.FieldType.Text

        Public Sub New(ByVal FieldName As String, ByVal Value As Object)
            Me.FieldName = FieldName
            Me.Value = Value
        End Sub

        Public Sub New(ByVal FieldName As String, ByVal Value As Object, ByVal FieldType As LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer.ModEnums.FieldType)
            Me.New(FieldName, Value)
            Me.FieldType = FieldType
        End Sub
    End Class

End Namespace

' Stand-in for LORVAVEX.MINETRA.CoreFoundation.eBook.CoreFoundation.Enums of the maker's framework (not available here):
' only the enumerations and members the project calls (ComprasCore writes them as eBook.CoreFoundation.Enums.*).
' enumSectionType and enumFieldType of the same namespace are in the data half (Data/eBook/ModEnums.vb).

Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.CoreFoundation.Enums

    ''' <summary>How a filter detail joins the previous one.</summary>
    Public Enum enumConcat
        Y = 0
    End Enum

    ''' <summary>Comparison of a filter detail.</summary>
    Public Enum enumCondicion
        IGUAL = 0
    End Enum

End Namespace

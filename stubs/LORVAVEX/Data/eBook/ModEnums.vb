' Stand-in for LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer.ModEnums and the enumFieldType / enumSectionType of
' eBook.CoreFoundation.Enums and eBook.Section of the maker's framework (not available here): every spelling the project's files use, only those.

Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer

    Public Module ModEnums

        ''' <summary>
        ''' Kind of value a CLS_FieldValues carries. The callers use many spellings; each is mapped (by its value) to
        ''' the column type it stands for: 0 no type / key, 1 text (VARCHAR), 2 number (DECIMAL), 3 date (DATETIME),
        ''' 4 boolean (BOOLEAN), 5 key text (VARCHAR). InsertinBook/UpdateinBook convert each value to the real
        ''' column's type, so the spelling only documents the caller's intent.
        ''' </summary>
        Public Enum FieldType
            Null = 0
            Generic = 0
            IdReference = 0
            whereKey = 0
            K_DOCID = 0

            Text = 1
            TEXTO = 1
            CADENA = 1
            character = 1
            CharacterType = 1
            [Char] = 1
            [String] = 1
            FTstring = 1
            FieldTypeString = 1
            FieldType_String = 1
            memo = 1
            LIST_DISTINCT_STR = 1

            NUMERIC = 2
            NUMERO = 2
            Numerico = 2
            Number = 2
            NumberT = 2
            NumericField = 2
            NumericType = 2
            TypeNumeric = 2
            FTNumber = 2
            FieldType_Number = 2
            [Decimal] = 2
            FLOTANTE = 2
            N_Deci = 2
            Entero = 2
            BigInt = 2
            INTEGER_TYPE = 2
            TypeInteger = 2
            FieldTypeInteger = 2

            FECHA = 3
            [Date] = 3
            DATE_ = 3
            DateTime = 3
            timedate = 3
            TypeDateTime = 3
            FieldType_Date = 3

            Booleano = 4
            BOOLEAN_ = 4
            Logic = 4
            TypeBoolean = 4
            CHECKBOX = 4
            SINO = 4
            Flag = 4

            CLAVE = 5
        End Enum

        ''' <summary>Section of a template field: header (E) or detail (D); the value is the letter's code.</summary>
        Public Enum SectionType
            Encabezado = 69
            Detalle = 68
        End Enum

        ''' <summary>Template field types as the purchasing templates name them .</summary>
        Public Enum enumFieldType
            TEXTO = 1
            NUMERO = 2
            FECHA = 3
            SINO = 4
            CLAVE = 5
        End Enum

        Public Enum enumSectionType
            Encabezado = 69
            Detalle = 68
        End Enum

    End Module

End Namespace

Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.CoreFoundation.Enums

    ''' <summary>Template field types as ComprasCore names them (eBook.CoreFoundation.Enums.*); same values as ModEnums.enumFieldType.</summary>
    Public Enum enumFieldType
        TEXTO = 1
        NUMERO = 2
        FECHA = 3
        SINO = 4
        CLAVE = 5
    End Enum

    ''' <summary>Section of a template field; the value is the code of the letter E (header) or D (detail).</summary>
    Public Enum enumSectionType
        Encabezado = 69
        Detalle = 68
    End Enum

End Namespace

Namespace LORVAVEX.MINETRA.CoreFoundation.eBook

    ''' <summary>Section of a template field as InventCore writes it (eBOOK.Section.Encabezado); the value is the letter's code.</summary>
    Public Enum Section
        Encabezado = 69
        Detalle = 68
    End Enum

End Namespace

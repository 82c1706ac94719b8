' Stand-in for the maker's file and image helpers (LORVAVEX.PROCNASA.BusinessLayer CLS_Image, CLS_FileAccess; not
' available here): only the members the project calls.
Imports System.Drawing.Imaging

Namespace LORVAVEX.PROCNASA.BusinessLayer

    Public Class CLS_Image

        ''' <summary>The image encoded in the given format (Nothing for no image).</summary>
        Public Shared Function ConvertImageToByteArray(ByVal Img As Image, ByVal Format As ImageFormat) As Byte()
            If Img Is Nothing Then Return Nothing
            Using ms As New IO.MemoryStream()
                Img.Save(ms, Format)
                Return ms.ToArray()
            End Using
        End Function

    End Class

    Public Class CLS_FileAccess

        ''' <summary>Writes the bytes to the file (replacing it).</summary>
        Public Shared Sub WriteFile(ByVal FilePath As String, ByVal Data As Byte())
            IO.File.WriteAllBytes(FilePath, Data)
        End Sub

    End Class

End Namespace

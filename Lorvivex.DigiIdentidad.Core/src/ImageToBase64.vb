''' <summary>
''' Gives an image file as base64 text, for callers that carry images inside text (COM, web).
''' </summary>
Friend NotInheritable Class ImageToBase64

    Private Sub New()
    End Sub

    ''' <summary>
    ''' The file's bytes as they are stored, in base64; an empty path or a missing file gives "".
    ''' </summary>
    Public Shared Function ConvertImage(ByVal Ruta As String) As String
        If String.IsNullOrEmpty(Ruta) OrElse Not IO.File.Exists(Ruta) Then Return String.Empty
        Return Convert.ToBase64String(IO.File.ReadAllBytes(Ruta))
    End Function

End Class

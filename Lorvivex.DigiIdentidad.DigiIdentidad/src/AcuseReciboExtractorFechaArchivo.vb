' Reads a date from the start of the front-image file name, and returns Nothing when the item, the
' path or the date is missing or cannot be parsed.
Imports Lorvivex.DigiIdentidad.Core

Public Class AcuseReciboExtractorFechaArchivo
    Public Function ExtraerFecha(item As IntnDocumentoIdentidad) As Date?
        If IsNothing(item) Then
            Return Nothing
        Else
            If String.IsNullOrEmpty(item.RutaImagenAnverso) Then
                Return Nothing
            Else
                Dim nombreArchivo As String = System.IO.Path.GetFileNameWithoutExtension(item.RutaImagenAnverso)

                ' At least ten characters are required, although only the first eight are parsed.
                If nombreArchivo.Length < 10 Then
                    Return Nothing
                Else
                    Dim fecha As Date = Date.MinValue
                    Dim cultura As Globalization.CultureInfo = Globalization.CultureInfo.CreateSpecificCulture("es-ES")
                    Dim formato As String = "yyyyMMdd"

                    ' Exact parsing needs the first eight characters to be digits in yyyyMMdd
                    ' order; otherwise the result is Nothing, never the Date.MinValue placeholder.
                    If Date.TryParseExact(nombreArchivo.Substring(0, 8), formato, cultura, Globalization.DateTimeStyles.None, fecha) Then

                        Return fecha

                    Else
                        Return Nothing
                    End If
                End If
            End If
        End If
    End Function
End Class

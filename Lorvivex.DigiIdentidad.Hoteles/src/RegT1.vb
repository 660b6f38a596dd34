''' <summary>
''' Header record (type 1) of a register file: "1|code|name|yyyyMMdd|HHmm|count|".
''' </summary>
Public Class RegT1
    Public Property CodigoDeEstablecimiento As String
    Public Property NombreDelEstablecimiento As String
    Public Property FechaConfeccionFichero As String
    Public Property HoraConfeccionFichero As String
End Class

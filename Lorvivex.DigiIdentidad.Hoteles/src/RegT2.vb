Imports Lorvivex.DigiIdentidad.Core

''' <summary>
''' Guest record (type 2) of a register file. Dates are written yyyyMMdd, like the header's; a date
''' that does not parse in the current culture stays empty.
''' </summary>
Public Class RegT2
    Public Property NumeroDocIdentidad As String
    Public Property NumeroDePasaporte As String
    Public Property TipoDeDocumentoIdentidad As String
    Public Property FechaExpedicionDocIdentidad As String
    Public Property PrimerApellido As String
    Public Property SegundoApellido As String
    Public Property Nombre As String
    Public Property Sexo As String
    Public Property FechaDeNacimiento As String
    Public Property PaisNacionalidad As String
    Public Property FechaEntrada As String

    Public Sub EstableceFechaDeNacimiento(fecha As String)
        FechaDeNacimiento = FormatoFecha(fecha)
    End Sub

    Public Sub EstableceFechaExpedicionDocIdentidad(fecha As String)
        FechaExpedicionDocIdentidad = FormatoFecha(fecha)
    End Sub

    Public Sub EstableceFechaEntrada(fecha As Date)
        FechaEntrada = fecha.ToString("yyyyMMdd")
    End Sub

    Public Sub EstableceTipoDeDocumentoIdentidad(tipo As ntnTipoDocumento)
        TipoDeDocumentoIdentidad = New HelperTransformaciones().GetTipoDocumentoHotel(tipo)
    End Sub

    Private Shared Function FormatoFecha(fecha As String) As String
        Dim valor As Date
        If Date.TryParse(fecha, valor) Then Return valor.ToString("yyyyMMdd")
        Return String.Empty
    End Function
End Class

''' <summary>
''' The hotel's settings, kept by ControlHoteles as GestionHotelera.xml through XmlSerializer.
''' </summary>
Public Class ConfiguracionHotel
    Public Property Activado As Boolean
    ''' <summary>
    ''' Folder of the register files, one subfolder per year.
    ''' </summary>
    Public Property RutaArchivos As String
    Public Property CodigoHotel As String
    ''' <summary>
    ''' Number of the next register file, 1 to 999.
    ''' </summary>
    Public Property Contador As Integer
    Public Property NombreHotel As String
    Public Property Municipio As String
    Public Property Provincia As String
    Public Property CIFEstablecimiento As String
    Public Property ImprimirParteViajeros As Boolean
    Public Property MostrarPrevisualizacionParteViajeros As Boolean
    Public Property ImprimirPartePersonalizado As Boolean
    Public Property GestionHoteleraVersion As GestionHoteleraVersionEnum
End Class

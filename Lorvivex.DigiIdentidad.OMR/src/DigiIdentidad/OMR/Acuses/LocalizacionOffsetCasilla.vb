Imports System.Xml.Serialization
Namespace DigiIdentidad.OMR.Acuses
''' <summary>
''' Permite configurar y ofSETear las posibles desalineaciones.
''' </summary>
''' <remarks></remarks>
<Serializable()> _
Public Class LocalizacionOffsetCasilla

    ''' <summary>
    ''' Desplazamiento horizontal del centro del código de barras respecto al origen del acuse de recibo-enunciado, expresado en milímetros
    ''' </summary>
    ''' <value>Valor positivo o negativo en milímetros</value>
    ''' <returns>Valor positivo o negativo en milímetros</returns>
    ''' <remarks></remarks>
    Public Property DesplazamientoHorizontalCodigoBarras_mm As Single


    ''' <summary>
    ''' Desplazamiento vertical del centro del código de barras respecto al origen del acuse de recibo-enunciado, expresado en milímetros
    ''' </summary>
    ''' <value>Valor positivo o negativo en milímetros</value>
    ''' <returns>Valor positivo o negativo en milímetros</returns>
    ''' <remarks></remarks>
    Public Property DesplazamientoVerticalCodigoBarras_mm As Single


    ''' <summary>
    ''' Anchura del código de identificación del acuse (marcas que forman el código de barras) expresado en milímetros
    ''' </summary>
    ''' <value>Valor real</value>
    ''' <returns>Valor real</returns>
    ''' <remarks></remarks>
    Public Property AnchuraCodigoBarras_mm As Single

    ''' <summary>
    ''' Altura del código de identificación del acuse (marcas que forman el código de barras) expresado en milímetros
    ''' </summary>
    ''' <value>Valor real</value>
    ''' <returns>Valor real</returns>
    ''' <remarks></remarks>
    Public Property AlturaCodigoBarras_mm As Single

    ''' <summary>
    ''' Determina si se debe buscar el mínimo blob contenedor.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property BuscarMinimoBlobContenedor As Boolean = False

    ''' <summary>
    ''' Contiene la posición absoluta de la casilla
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <XmlIgnore()> _
    Public Property Rectangulo As New Rectangle


End Class
End Namespace

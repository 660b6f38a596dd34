Imports System.Xml.Serialization
Namespace DigiIdentidad.OMR.Acuses
''' <summary>
''' Define los parámetros asociados al modelo del acuse de recibo.
''' </summary>
''' <remarks></remarks>
<Serializable()> _
Public Class ModeloCasillas


    ''' <summary>
    ''' Tres en modelo de pruebas, en principio siete
    ''' </summary>
    ''' <value>32 bit con signo</value>
    ''' <returns>32 bit con signo</returns>
    ''' <remarks></remarks>
    Public Property NumCasillasColumnaIzqda As Int32


    ''' <summary>
    ''' Cero en modelo de pruebas, en principio tres.
    ''' </summary>
    ''' <value>32 bit con signo</value>
    ''' <returns>32 bit con signo</returns>
    ''' <remarks></remarks>
    Public Property NumCasillasColumnaDcha As Int32


    ''' <summary>
    '''   Máxima desviación vertical aceptada para una casilla en el proceso del reconocimeinto automático. Dado en milímetros.
    ''' </summary>
    ''' <value>Valor real</value>
    ''' <returns>Valor real</returns>
    ''' <remarks></remarks>
    Public Property ToleranciaAlineacionVertical_mm As Single = 0.5 'milimetros

    ''' <summary>
    '''   Máxima desviación horizontal aceptada para una casilla en el proceso de reconocimiento automático. Dado en milímetros.
    ''' </summary>
    ''' <value>Valor real</value>
    ''' <returns>Valor real</returns>
    ''' <remarks></remarks>
    Public Property ToleranciaAlineacionHorizontal_mm As Single = 0.5 'milimetros

    ''' <summary>
    '''   Anchura mínima tolerada para considerar una casilla válida en el reconocimiento automático. Dato en milímetros.
    ''' </summary>
    ''' <value>Valor real</value>
    ''' <returns>Valor real</returns>
    ''' <remarks></remarks>
    Public Property AnchuraMinimaCasilla_mm As Single

    ''' <summary>
    '''   Anchura máxima tolerada para considerar una casilla válida en el reconocimiento automático. Dato en milímetros.
    ''' </summary>
    ''' <value>Valor real</value>
    ''' <returns>Valor real</returns>
    ''' <remarks></remarks>
    Public Property AnchuraMaximaCasilla_mm As Single


    ''' <summary>
    '''   Altura mínima tolerada para considerar una casilla válida en el reconocimiento automático. Dato en milímetros.
    ''' </summary>
    ''' <value>Valor real</value>
    ''' <returns>Valor real</returns>
    ''' <remarks></remarks>
    Public Property AlturaMinimaCasilla_mm As Single 'milimetros

    ''' <summary>
    '''   Altura máxima tolerada para considerar una casilla válida en el reconocimiento automático. Dato en milímetros.
    ''' </summary>
    ''' <value>Valor real</value>
    ''' <returns>Valor real</returns>
    ''' <remarks></remarks>
    Public Property AlturaMaximaCasilla_mm As Single 'milimetros


    ''' <summary>
    '''   En el reconocimiento automático si este valor es excedido por el de autocorrelación (su complementario) Se considera que el marcado en la casilla marcada como si/no es seguro.
    ''' </summary>
    ''' <value>Valor real con formato %</value>
    ''' <returns>Valor real con formato %</returns>
    ''' <remarks></remarks>
    Public Property Umbral_Dudosos As Double = 0.15


    ''' <summary>
    '''   En el reconocimiento automático, el umbral a partir del cual la casilla se considera de forma inequívoca casilla marcada como si/no - en la que se ha leído una X o similar.
    ''' </summary>
    ''' <value>Valor real con formato %</value>
    ''' <returns>Valor real con formato %</returns>
    ''' <remarks></remarks>
    Public Property Umbral_Marcados As Double = 0.3

    ''' <summary>
    ''' Cada una de las filas de casillas.
    ''' </summary>
    ''' <value>Colección de objetos Fila</value>
    ''' <returns>Colección de objetos Fila</returns>
    ''' <remarks></remarks>
    Public Property Filas As New List(Of Fila)


    ''' <summary>
    ''' Opcional. Las casillas sueltas se pueden emplear como cajas de chequeo y no interactuan con el reconocimiento automático 
    ''' </summary>
    ''' <remarks></remarks>
    Public Property CasillasSueltas As New List(Of CasillaAislada)

    ''' <summary>
    ''' Starts as No_definida, so a model that has not been read reports no result.
    ''' </summary>
    Private _resultado As CasillaTypeEnum = CasillaTypeEnum.No_definida

    ''' <summary>
    ''' Pass-through with no validation. Any CasillaTypeEnum value is stored, including one
    ''' converted from a number that the enum does not declare.
    ''' </summary>
    Public Property Resultado As CasillaTypeEnum
        Get
            Return _resultado
        End Get
        Set(ByVal value As CasillaTypeEnum)
            _resultado = value
        End Set
    End Property

End Class
End Namespace

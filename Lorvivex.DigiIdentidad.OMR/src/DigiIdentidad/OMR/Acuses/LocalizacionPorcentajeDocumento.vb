Namespace DigiIdentidad.OMR.Acuses
''' <summary>
''' Permite configurar la posibilidad de que el documento sea insertado en mitad de la hoja por efectos del mal funcioanmiento de los escaners de mesa.
''' </summary>
''' <remarks></remarks>
<Serializable()> _
Public Class LocalizacionPorcentajeDocumento

    ''' <summary>
    ''' Porcentaje de inicio por la izquierda de cada funcionalidad de casilla ubicada en el modelo original del acuse, ofreciendo la posibilidad de no estar ubicadas en los mismos sitios si el documento está ubicado en el centro de las hojas. Si no se ha hecho la proyección esta propiedad vale 0.
    ''' </summary>
    ''' <value>Valor real porcentual</value>
    ''' <returns>Valor real porcentual</returns>
    ''' <remarks></remarks>
    Public Property LeftStartPercentage As Double

    ''' <summary>
    ''' Porcentaje de inicio por arriba de cada funcionalidad de casilla ubicada en el modelo original del acuse, ofreciendo la posibilidad de no estar ubicadas en los mismos sitios si el documento está ubicado en el centro de las hojas. Si no se ha hecho la proyección esta propiedad vale 0.
    ''' </summary>
    ''' <value>Valor real porcentual</value>
    ''' <returns>Valor real porcentual</returns>
    ''' <remarks></remarks>
    Public Property TopStartPercentage As Double

    ''' <summary>
    ''' Porcentaje que incide en la anchura, ofreciendo la posibilidad de que la imagen esté posicionada en el centro de las hojas y que por tanto no tenga la misma dimensión que el original. Este valor se emplea para proyectar la imagen original en el momento de la carga en sus dimensiones reales. En el momento de la explotación se emplea este sistema de proyección para poder adaptar las coordenadas del acuse a la imagen real escaneada de tamaño reducido.
    ''' </summary>
    ''' <value>Valor real porcentual</value>
    ''' <returns>Valor real porcentual</returns>
    ''' <remarks></remarks>
    Public Property WithPercentage As Double

    ''' <summary>
    ''' Porcentaje que incide en la altura, ofreciendo la posibilidad de que la imagen esté posicionada en el centro de las hojas y que por tanto no tenga la misma dimensión que el original. Este valor se emplea para proyectar la imagen original en el momento de la carga en sus dimensiones reales. En el momento de la explotación se emplea este sistema de proyección para poder adaptar las coordenadas del acuse a la imagen real escaneada de tamaño reducido.
    ''' </summary>
    ''' <value>Valor real porcentual</value>
    ''' <returns>Valor real porcentual</returns>
    ''' <remarks></remarks>
    Public Property HeightPercentage As Double

End Class
End Namespace

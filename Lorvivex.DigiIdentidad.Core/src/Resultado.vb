''' <summary>
''' Representa el resultado de un documento leido, sus datos y la comprobación si existe sello si tiene más de una hoja.
''' </summary>
''' <remarks>Solo vecerá tras consultar las demás capas de la aplicación</remarks> 
<System.Runtime.InteropServices.Guid("A23054F0-F54D-484A-823C-F2F9631A3460")> _
Public Class Resultado
    Implements IResultado


    ''' <summary>
    ''' Carga por defecto
    ''' </summary>
    Public Sub New()
        ' Empty rather than Nothing, so Texto falls back to the standard message for Codigo
        ' until a custom text is set.
        TextoEstandar = ""
    End Sub


    ''' <summary>
    ''' Codigo de error (0 y mayores si éxito)
    ''' </summary>
    ''' <value>Codigo</value>
    ''' <returns>Codigo de error</returns>
    Public Property Codigo() As EResultado Implements IResultado.Codigo

    ''' <summary>
    ''' Texto Éxito / Fracaso
    ''' </summary>
    ''' <value>Un Texto</value>
    ''' <returns>Un Texto</returns>
    Public Property Texto() As String Implements IResultado.Texto
        Get
            ' A custom text set through Texto wins over the standard message for Codigo, and
            ' either one is passed through localization.
            If String.IsNullOrEmpty(TextoEstandar) Then
                ' Codigo must have an entry in ResultadoMensajes; a code without one, such as
                ' LicenseProblem, throws KeyNotFoundException here unless a custom text was
                ' set first.
                Return LocalizationHelper.LocalizarTexto(ResultadoMensajes(Codigo))
            Else
                Return LocalizationHelper.LocalizarTexto(TextoEstandar)
            End If
        End Get
        Set(ByVal value As String)
            TextoEstandar = value
        End Set
    End Property

#Region "Private"

    ''' <summary>
    ''' Setting Texto to Nothing or "" brings back the standard message.
    ''' </summary>
    Private TextoEstandar As String

    'Textos estándar posibles del resultado
    Private Shared ResultadoMensajes As New Dictionary(Of EResultado, String) From _
            {{EResultado.Correcto, "Correcto"}, _
             {EResultado.General, "Error"}, _
             {EResultado.RC_FAILURE, "Falla la conexión con el escáner"}, _
             {EResultado.RC_NOT_DS_FJTWAIN, "No se encuentra disponible un driver de escáner válido"}, _
             {EResultado.RC_CANCEL, "Operación cancelada"}, _
             {EResultado.ErrorImagen, "Errores tratamiento Imagen"}, _
             {EResultado.ErrorRutas, "Errores Configuración de Rutas. Revise Config.xml"}, _
             {EResultado.ErrorProcesar, "Errores al Procesar Documentos"}, _
             {EResultado.ErrorOCR, "Errores al Realizar OCR."}, _
             {EResultado.ImagenVolteada, "Detección imagen volteada."}, _
             {EResultado.OMR, "Error al realizar OMR."} _
             }

#End Region


End Class

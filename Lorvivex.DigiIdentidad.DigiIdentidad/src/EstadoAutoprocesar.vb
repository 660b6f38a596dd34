''' <summary>
''' Reads the Autoprocesar setting without regard to case to report the auto-processing mode: a
''' missing value or "NO" means no auto-processing, while "PRESENTAR" and "DUDOSOS" each match only
''' their own text.
''' </summary>
Public Class EstadoAutoprocesar

    Public Shared Function NoAutoProcesar() As Boolean
        Return IsNothing(OpcionesGeneral.Default.Autoprocesar) OrElse OpcionesGeneral.Default.Autoprocesar.ToString.ToUpper = "NO"
    End Function
    Public Shared Function AutoProcesarPresentando() As Boolean
        Return IsNothing(OpcionesGeneral.Default.Autoprocesar) = False AndAlso OpcionesGeneral.Default.Autoprocesar.ToString.ToUpper = "PRESENTAR"
    End Function
    Public Shared Function NoAutoProcesarADudosos() As Boolean
        Return IsNothing(OpcionesGeneral.Default.Autoprocesar) = False AndAlso OpcionesGeneral.Default.Autoprocesar.ToString.ToUpper = "DUDOSOS"
    End Function

End Class

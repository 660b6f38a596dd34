' Mean and sample standard deviation of Single arrays, plus a trimmed mean that averages only
' values within a given number of deviations of the mean.
Namespace DigiIdentidad.OMR.Acuses
Public Class UtlEstadist

  Public Shared Function Media(valores As Single()) As Single
    Return valores.Average()
  End Function

  Public Shared Function MediaConDescartes(valores As Integer(), intervaloStdDev As Integer) As Single
    Return MediaConDescartes(valores.Select(Function(f) CSng(f)).ToArray(), intervaloStdDev)
  End Function

  ''' <summary>
  ''' Empty input returns 0. Example with 1, 2, 3, 100 and interval 1: mean 26.5, deviation about
  ''' 49.0, kept range about -22.5 to 75.5, so 100 is dropped and the result is 2.
  ''' </summary>
  Public Shared Function MediaConDescartes(valores As Single(), intervaloStdDev As Integer) As Single

    If valores.Count = 0 Then ' No podemos sacar la MEDIA ni el StdDev si no hay valores!!!
      Return 0
    End If

    Dim mediaValores As Single = valores.Average()
    Dim desviacion As Single = StdDev(valores, mediaValores)
    Return valores.Where(Function(f)
                           Return (f >= mediaValores - intervaloStdDev * desviacion) And
                                  (f <= mediaValores + intervaloStdDev * desviacion)
                         End Function).Average()
  End Function

  Public Shared Function StdDev(valores As Single()) As Single
    Dim mediaValores As Single = Media(valores)
    Return StdDev(valores, mediaValores)
  End Function

  ''' <summary>
  ''' Divides by n - 1; fewer than two values give 0.
  ''' </summary>
  Public Shared Function StdDev(valores As Single(), media As Single) As Single

    Dim cuentaValores = valores.Count
    If cuentaValores < 2 Then
      Return 0
    End If

    Dim sum As Single = 0
    For Each valEnArray As Single In valores
      Dim diffHelper As Single = valEnArray - media
      sum += diffHelper * diffHelper
    Next

    Return CSng(Math.Sqrt(sum / (cuentaValores - 1)))
  End Function

End Class
End Namespace

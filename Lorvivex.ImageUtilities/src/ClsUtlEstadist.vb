Imports Lorvivex.ImageUtilities.Interfaces.Utilities

Public Class ClsUtlEstadist : Implements IUtlEstadist

    Public Function Media(valores() As Single) As Single Implements IUtlEstadist.Media
        ' Enumerable.Average throws on an empty array.
        Return valores.Average()
    End Function

    Public Function MediaConDescartes(valores() As Integer, intervaloStdDev As Integer) As Single Implements IUtlEstadist.MediaConDescartes
        ' Widened to Single so the Single overload does the work.
        Dim valuesArray = (From v In valores Select CSng(v)).ToArray()
        Return MediaConDescartes(valuesArray, intervaloStdDev)
    End Function

    ''' <summary>Calcula media de valores después de descartar los que caen fuera del intervalo media +/- stdDev.</summary>
    ''' <param name="valores">Lista de valores a calcular la media.</param>
    ''' <param name="intervaloStdDev">Intervalo, expresando la desviación estándar, a tener en cuenta para calcular la media.</param>
    ''' <returns>Si la lista está vacía, se devolverá 0.</returns>
    Public Function MediaConDescartes(valores() As Single, intervaloStdDev As Integer) As Single Implements IUtlEstadist.MediaConDescartes
        If valores.Count = 0 Then
            Return 0
        End If

        Dim media_ As Single = valores.Average()
        Dim stdDev_ As Single = StdDev(valores, media_)

        ' Keeps values within media ± k·stdDev, inclusive. For 1,2,3,10 the mean is 4 and the
        ' stdDev 4.08, so k = 1 keeps 1,2,3 and returns 2. If nothing is kept, Average throws.
        Return valores.Where(Function(valor) valor >= media_ - intervaloStdDev * stdDev_ And valor <= media_ + intervaloStdDev * stdDev_).Average()
    End Function

    Public Function StdDev(valores() As Single) As Single Implements IUtlEstadist.StdDev
        Dim media_ As Single = Media(valores)

        Return StdDev(valores, media_)
    End Function

    Public Function StdDev(valores() As Single, media As Single) As Single Implements IUtlEstadist.StdDev
        Dim num_puntos = valores.Count

        ' Fewer than two values would divide by zero below.
        If num_puntos < 2 Then
            ' Allow for no "real" data points.
            Return 0
        End If

        Dim AcumuladorDiferenciasMedia As Single
        For Each valor In valores
            Dim dif As Single = valor - media
            AcumuladorDiferenciasMedia += dif * dif
        Next

        ' Divides by n - 1, giving the sample standard deviation.
        Return CSng(Math.Sqrt(AcumuladorDiferenciasMedia / (num_puntos - 1)))
    End Function

End Class

REM --------------------------------------------------------
REM **
REM **     Tipos de Metodos basados en el análisis
REM **     del número de colores
REM **
REM --------------------------------------------------------
Friend Class DetectarPorColoresNumeroColor

    ''' <summary>
    ''' Pixel counts that DetectarPorHistograma sets from CountColor, in the order of its variables
    ''' LowBlue, LowRed, lowGreen, LowWhite and LowBlack. All counts left at 0 fall through every
    ''' branch to Desconocido.
    ''' </summary>
    Public NumColores As Double = 0
    Public NumColores1 As Double = 0
    Public NumColores2 As Double = 0
    Public NumColores3 As Double = 0
    Public NumColores4 As Double = 0


    REM --------------------------------------------------------
    REM **
    REM **  determina el componente de histograma que nos permite
    REM **       detectar las opciones menos fiables
    REM **      Las que se basan en detección por NUMERO DE COLORES
    REM **
    REM --------------------------------------------------------
    Public Function DetectarPorNumeroColores() As ntnTipoCarasDocumento

        ' Branches are tried in order and the first match returns. This one needs NumColores from
        ' 2500 to 67000 and NumColores1 above 5500, and NumColores3 then picks the face.
        If (NumColores >= 2500) AndAlso (NumColores <= 67000) AndAlso (NumColores1 > 5500) Then
            If NumColores3 >= 15000 Then
                Return ntnTipoCarasDocumento.PermisoResidenciaCaraB
            ElseIf ((NumColores3 < 15000) AndAlso (NumColores3 > 500)) Then
                Return ntnTipoCarasDocumento.PermisoResidenciaCaraA
            ElseIf (NumColores3 <= 50) Then
                Return ntnTipoCarasDocumento.ExtranjeroB
            Else
                Return ntnTipoCarasDocumento.PermisoResidenciaCaraA
            End If
        ElseIf ((NumColores > 40000) AndAlso (NumColores1 < 1000)) Then
            Return ntnTipoCarasDocumento.eDNICaraB
        ElseIf ((NumColores > 50000) AndAlso (NumColores1 < 1700)) Then
            Return ntnTipoCarasDocumento.eDNICaraB
        ElseIf ((NumColores > 15000) AndAlso (NumColores < 45000) AndAlso (NumColores1 < 3500)) Then
            Return ntnTipoCarasDocumento.eDNICaraB
        ElseIf ((NumColores > 55000) AndAlso (NumColores < 75000) AndAlso (NumColores1 > 9500) AndAlso (NumColores3 >= 15000)) Then
            Return ntnTipoCarasDocumento.PermisoResidenciaCaraB
        ElseIf (NumColores > 65000) Then
            Return ntnTipoCarasDocumento.eDNICaraB
        ElseIf (NumColores2 >= 1700) Then
            If (NumColores1 >= 90000) Then
                Return ntnTipoCarasDocumento.PermisoResidenciaCaraA
            ElseIf (NumColores1 >= 17000) Then
                Return ntnTipoCarasDocumento.PermisoResidenciaCaraB
            Else
                Return ntnTipoCarasDocumento.permisoConducirB
            End If
        Else
            ' Here NumColores2 is below 1700. NumColores1 from 17000 to 19999 with NumColores2
            ' below 100 matches nothing and ends in Desconocido, as does NumColores1 below 17000
            ' without enough NumColores4.
            If (NumColores1 >= 17000) Then
                If (NumColores1 >= 20000) Then
                    Return ntnTipoCarasDocumento.eDNICaraB
                ElseIf (NumColores2 >= 100) Then
                    Return ntnTipoCarasDocumento.PermisoResidenciaCaraB
                End If
            Else
                If (NumColores4 >= 1500) AndAlso (NumColores1 >= 1700) Then
                    Return ntnTipoCarasDocumento.DNICaraA
                End If
            End If
        End If
        Return ntnTipoCarasDocumento.Desconocido

    End Function

End Class

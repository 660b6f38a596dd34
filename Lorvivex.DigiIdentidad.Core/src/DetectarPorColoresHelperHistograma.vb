REM --------------------------------------------------------
REM **
REM **     Tipos de Metodos basados en el análisis
REM **     de colores en base a un histograma
REM **
REM --------------------------------------------------------
Class DetectarPorColoresHelperHistograma

    ''' <summary>
    ''' Pixel counts per gray level 0 to 255, taken from the caller's HistogramGet8Bpp call; the
    ''' constructor replaces this array.
    ''' </summary>
    Public Hist(255) As Integer

    ''' <summary>
    ''' Keeps a reference to the passed array. A shorter array would make the index reads below
    ''' throw; the caller's Try catches that and leaves the face as Desconocido.
    ''' </summary>
    Public Sub New(phist As Integer())
        Me.Hist = phist
    End Sub

    REM --------------------------------------------------------
    REM **
    REM **  Determina si es o no un DNI Electrónico Cara A
    REM **
    REM --------------------------------------------------------
    Public Function EsDNieA() As Integer
        ' Returns 100 or 0. DetectarPorHistograma uses this result and the others here directly as
        ' If conditions, where 100 converts to True and 0 to False.
        Dim resultado As Integer = 0
        ' AndAlso binds tighter than OrElse, which gives three alternatives. The third relaxes the
        ' checks at levels 3 and 4 but needs Hist(207) above 10000. Example: Hist(3) 80, Hist(100)
        ' 12000 and Hist(207) 5 pass through the second alternative.
        If (Hist(003) > 005) AndAlso (Hist(004) > 090) AndAlso (Hist(100) > 1000) AndAlso (Hist(207) > 700) _
                                         OrElse (Hist(003) > 075) AndAlso (Hist(100) > 10000) AndAlso (Hist(207) > 1) _
                                         OrElse ((Hist(003) > 000) AndAlso (Hist(004) > 70) AndAlso (Hist(100) > 2000) AndAlso (Hist(207) > 10000)) Then
            resultado = 100
        End If
        Return (resultado)
    End Function

    REM --------------------------------------------------------
    REM **
    REM **  Determina si es o no un DNI Electrónico Cara B
    REM **
    REM --------------------------------------------------------
    Public Function EsDNieB() As Integer
        Dim resultado As Integer = 0
        Return (resultado)
    End Function

    REM --------------------------------------------------------
    REM **
    REM **  Determina si es o no un DNI Rojo Cara Anverso A
    REM **  Pertenece a la prueba 117
    REM --------------------------------------------------------
    Public Function EsDNiARojo() As Integer
        Dim resultado As Integer = 0
        ' Four alternative profiles over the same levels. This first one accepts small counts at
        ' 87 and 94 when 171 and 172 fall in mid ranges, and of its two limits on level 208 the
        ' 30000 bound is the effective one. The later profiles need much larger counts at 94 and
        ' 130, with 171 and 208 nearly empty.
        If (Hist(094) > 0500) AndAlso (Hist(208) < 40000) AndAlso (Hist(209) < 40000) AndAlso (Hist(087) > 500) AndAlso (Hist(130) > 1000) AndAlso
                                         (Hist(172) > 32900) AndAlso (Hist(172) < 260000) AndAlso (Hist(171) < 50000) AndAlso
                                         (Hist(171) > 0800) AndAlso (Hist(208) < 30000) Then
            resultado = 100
        ElseIf (Hist(094) > 30000) AndAlso (Hist(208) < 1000) AndAlso (Hist(209) < 2600) AndAlso (Hist(087) > 08500) AndAlso (Hist(130) > 80000) AndAlso
                                         (Hist(172) > 85000) AndAlso (Hist(172) < 240000) AndAlso (Hist(171) < 1000) AndAlso (Hist(208) < 1000) Then
            resultado = 100
        ElseIf (Hist(094) > 20000) AndAlso (Hist(208) < 2000) AndAlso (Hist(209) < 5500) AndAlso (Hist(087) > 07500) AndAlso (Hist(130) > 58000) AndAlso
                                         (Hist(172) > 70000) AndAlso (Hist(172) < 240000) AndAlso (Hist(171) < 1000) AndAlso (Hist(208) < 1800) Then
            resultado = 100
        ElseIf (Hist(094) > 15000) AndAlso (Hist(208) < 2000) AndAlso (Hist(209) < 5500) AndAlso (Hist(087) > 65000) AndAlso (Hist(130) > 50000) AndAlso
                                         (Hist(172) > 60000) AndAlso (Hist(172) < 240000) AndAlso (Hist(171) < 1000) AndAlso (Hist(208) < 1800) Then
            resultado = 100
        End If
        Return (resultado)
    End Function

    REM --------------------------------------------------------
    REM **
    REM **  Determina si es o no un DNI Rojo Cara B
    REM **  Opción antiguo DNI
    REM --------------------------------------------------------
    Public Function EsDNiBRojo() As Integer
        Dim resultado As Integer = 0
        ' A single conjunction in which level 208 is limited twice, so the 20000 bound applies.
        ' Example: Hist(94) 40, Hist(87) 300, Hist(130) 400, Hist(172) 60000, Hist(171) 3000,
        ' Hist(215) 80000 and Hist(208) 15000 give 100.
        If (Hist(094) > 35) AndAlso (Hist(208) < 40000) AndAlso (Hist(087) > 200) AndAlso (Hist(130) > 300) AndAlso (Hist(172) > 50000) _
                                 AndAlso (Hist(171) > 2500) AndAlso (Hist(171) < 50000) AndAlso (Hist(215) < 90000) AndAlso (Hist(208) < 20000) Then
            resultado = 100
        End If
        Return (resultado)
    End Function

    REM --------------------------------------------------------
    REM **
    REM **        Permiso de Conducir - Cara Anverso A
    REM **        01/02 - Algoritmo basado en Histograma
    REM --------------------------------------------------------
    Public Function EsPermisoConducirA() As Integer
        Dim resultado As Integer = 0
        ' And and AndAlso share a precedence above OrElse, so this reads as (208 > 10000, 209 >
        ' 40000, 215 > 50000, 172 > 95000) OrElse (208 > 2000, 209 > 40000, 172 > 5000, 215
        ' between 31000 and 205000). The plain And evaluates both sides, but the result is the
        ' same.
        If ((Hist(208) > 10000) AndAlso (Hist(209) > 40000)) And (Hist(215) > 50000) And (Hist(172) > 95000) _
                                        OrElse (Hist(208) > 02000) AndAlso (Hist(209) > 40000) AndAlso (Hist(172) > 05000) AndAlso (Hist(215) > 31000) AndAlso (Hist(215) < 205000) Then
            resultado = 100
        ElseIf (Hist(208) > 04500) AndAlso (Hist(208) < 20000) AndAlso (Hist(209) > 22000) AndAlso (Hist(215) > 20000) AndAlso (Hist(172) > 23000) _
                                        AndAlso (Hist(088) < 10000) Then
            resultado = 100
        End If
        Return (resultado)
    End Function

    REM --------------------------------------------------------
    REM **
    REM **        Permiso de Residencia - Cara Anverso A
    REM **        02/02 - Algoritmo basado en Histograma
    REM --------------------------------------------------------
    Public Function EsPermisoResidencia() As Integer
        Dim resultado As Integer = 0
        ' Three alternatives joined by OrElse: non-empty levels 156 and 157 with high counts at
        ' 214 and 215; a nearly empty 156 with a filled 157; or a profile over levels 171 to 215
        ' with 215 capped at 205000.
        If ((Hist(156) > 100) AndAlso (Hist(157) > 100) AndAlso (Hist(215) > 15000) AndAlso (Hist(214) > 10000)) _
                                         OrElse (((Hist(156) < 15) AndAlso (Hist(157) > 5000)) AndAlso (Hist(215) < 90000) AndAlso (Hist(214) > 25000)) _
                                         OrElse (((Hist(208) > 12000) AndAlso (Hist(208) < 45000)) AndAlso (Hist(209) > 8500) _
                                         AndAlso (Hist(172) > 66000) AndAlso (Hist(215) > 45000) AndAlso (Hist(215) < 205000) AndAlso (Hist(171) > 2500)) Then
            resultado = 100
        ElseIf ((Hist(208) > 12000) AndAlso (Hist(208) < 45000)) AndAlso ((Hist(157) < 100) AndAlso (Hist(209) > 15000) _
                                         AndAlso (Hist(172) > 30000) AndAlso (Hist(215) > 205000) AndAlso (Hist(171) > 15000)) Then
            resultado = 100
        End If
        Return (resultado)
    End Function

    REM --------------------------------------------------------
    REM **
    REM **        EsNIEA
    REM **        03/02 - Algoritmo basado en Histograma
    REM --------------------------------------------------------
    Public Function EsNIEA() As Integer
        Dim resultado As Integer = 0
        ' Parsed as A OrElse (B AndAlso (C Or D)). A needs strong counts at 43 and 88 with 208,
        ' 209 and 215 almost empty. B checks 43, 88 and 215, and C and D are two profiles for 208
        ' and 209. Or evaluates both sides but gives the same result as OrElse.
        If (((Hist(043) > 015000) AndAlso (Hist(088) > 100000)) AndAlso ((Hist(215) < 5) AndAlso (Hist(208) < 10) AndAlso (Hist(209) < 20))) _
                                         OrElse (((Hist(043) > 3500) AndAlso (Hist(088) > 15) AndAlso (Hist(215) > 10000) AndAlso (Hist(215) < 95000)) _
                                         AndAlso ((Hist(208) > 48000) AndAlso (Hist(208) < 90000) AndAlso (Hist(209) > 700) AndAlso (Hist(209) < 12000) AndAlso (Hist(214) < 85000) _
                                         Or ((Hist(208) > 2000) AndAlso (Hist(209) > 80000)))) Then
            resultado = 100
        ElseIf ((Hist(043) > 30000) AndAlso (Hist(088) > 25000) AndAlso (Hist(215) < 4) AndAlso (Hist(208) < 8) AndAlso (Hist(209) < 15)) Then
            resultado = 100
        ElseIf ((Hist(043) > 4000) AndAlso (Hist(088) > 1000) AndAlso (Hist(215) > 140000) AndAlso (Hist(208) > 2000) AndAlso (Hist(209) > 75000)) Then
            resultado = 100
        ElseIf ((Hist(043) > 9000) AndAlso (Hist(088) > 8000) AndAlso (Hist(215) < 10000) AndAlso (Hist(208) > 40000) AndAlso (Hist(209) < 250)) Then
            resultado = 100
        End If
        Return (resultado)
    End Function

End Class

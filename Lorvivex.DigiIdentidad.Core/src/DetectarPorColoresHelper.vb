''' <summary>
''' Scores a document face from per-level red, green and blue pixel counts by checking them against
''' fixed count ranges. DetectarPorHistograma fills these arrays with HistogramGetARGB on a cloned
''' 8bpp image, builds this object, and calls its Es methods in a fixed order, stopping at the first
''' one that returns 100. Each method returns only 0 or 100 and reads a few levels, mostly 51, 102,
''' 153, 204, 205 and 255. The methods share no state besides the three arrays and can be called in
''' any order.
''' </summary>
Class DetectarPorColoresHelper

    ''' <summary>
    ''' Counts per level for each channel, indexed 0 to 255. The constructor replaces these
    ''' 256-element arrays, so every index read below must exist in the arrays the caller passes.
    ''' </summary>
    Public arHistoR(255) As Integer
    Public arHistoG(255) As Integer
    Public arHistoB(255) As Integer


    ''' <summary>
    ''' Arrays are reference types, so this keeps the caller's arrays rather than copies. The caller
    ''' fills them before building this object and does not change them afterwards.
    ''' </summary>
    Public Sub New(parHistoR() As Integer, parHistoG() As Integer, parHistoB() As Integer)
        arHistoR = parHistoR
        arHistoG = parHistoG
        arHistoB = parHistoB
    End Sub

    REM  --------------------------------------------------------
    REM  **
    REM  **      Determina repitiendo un montón de Script
    REM  **          Si es un DNI Eletrónico Cara A
    REM  **      Las pruebas de los DNI antiguos son la 105
    REM  **      Los DNI Electrónicos no tienen prueba
    REM  **      De hecho se añadió a posteriori
    REM  **
    REM  --------------------------------------------------------
    Public Function EsDNieA() As Integer

        ' Starts at the no-match score; only the nested conditions below raise it to 100.
        Dim resultado As Integer = 0
        ' AndAlso binds tighter than OrElse, so this gate passes in one of two cases. In the
        ' first, green at 204 is near or above red, red is above blue, and blue at 102 exceeds
        ' 70000. In the second, every limit in the other group holds. Example: G204 310000, R204
        ' 300000, B204 120000 and B102 80000 pass through the first group.
        If ((Math.Abs(arHistoG(204) - arHistoR(204)) < 10000) OrElse (arHistoG(204) > arHistoR(204))) AndAlso (arHistoR(204) > arHistoB(204)) AndAlso (arHistoB(102) > 70000) _
                                         OrElse ((arHistoR(204) > 220000) AndAlso (arHistoG(204) > 150000) AndAlso (arHistoG(204) < 400000) AndAlso (arHistoB(204) > 95000) AndAlso (arHistoB(204) < 295000) AndAlso (arHistoR(051) < 55000)) Then
            ' Failing this inner test leaves 0 and skips the ElseIf gates below, because they
            ' belong to the same If; passing the first gate means the later gates can no longer
            ' give 100.
            If ((arHistoG(153) < arHistoR(153)) OrElse (Math.Abs(arHistoG(153) - arHistoR(153)) < 25000)) AndAlso ((arHistoG(153) < arHistoB(153) OrElse (Math.Abs(arHistoG(153) - arHistoB(153)) < 125000)) AndAlso (arHistoG(153) < 300000) AndAlso
                                             (arHistoG(153) > 30000)) AndAlso (arHistoB(051) > arHistoG(051) OrElse (Math.Abs(arHistoB(051) - arHistoG(051)) < 12000)) AndAlso ((Math.Abs(arHistoG(051) - arHistoR(051)) < 9000) OrElse (arHistoG(051) > arHistoR(051) OrElse (arHistoG(051) < 33000) AndAlso (arHistoB(051) < 58000))) AndAlso (arHistoB(102) > 35000) Then
                resultado = 100
            End If
        ElseIf (arHistoR(204) > 75000) AndAlso (arHistoR(204) < 200000) AndAlso (arHistoG(204) > 50000) AndAlso (arHistoG(204) < 150000) AndAlso (arHistoB(204) < 95000) _
                                         AndAlso (arHistoB(204) > 15000) AndAlso (arHistoR(051) < 25000) Then
            ' An image that matches this gate's outer ranges but fails this test returns 0, even
            ' if a later gate with an overlapping R204 range, such as 190000, would have matched.
            If ((arHistoR(153) > 15000) AndAlso (arHistoR(153) < 95000)) AndAlso ((arHistoG(153) < 65000) AndAlso (arHistoG(153) > 10000)) AndAlso ((arHistoB(153) > 35000) AndAlso (arHistoB(153) < 100000)) Then
                resultado = 100
            End If
        ElseIf ((arHistoR(204) > 175000) AndAlso (arHistoR(204) < 300000)) AndAlso ((arHistoG(204) > 75000) AndAlso (arHistoG(204) < 250000)) AndAlso ((arHistoB(204) < 125000) AndAlso (arHistoB(204) > 55000)) _
                                         AndAlso (arHistoR(051) < 25000) Then
            If ((arHistoR(153) > 45000) AndAlso (arHistoR(153) < 150000)) AndAlso ((arHistoG(153) < 120000) AndAlso (arHistoG(153) > 15000)) AndAlso ((arHistoB(153) > 55000) AndAlso (arHistoB(153) < 200000)) Then
                resultado = 100
            End If
        ElseIf (arHistoR(204) > 185000) AndAlso (arHistoR(204) < 400000) AndAlso (arHistoG(204) > 125000) AndAlso (arHistoG(204) < 400000) AndAlso (arHistoB(204) < 325000) AndAlso (arHistoB(204) > 75000) _
                                         AndAlso (arHistoR(051) < 75000) Then
            ' This last gate has two inner alternatives; the second drops the B051 check and asks
            ' for G153 above 120000 instead of below 130000.
            If (arHistoR(153) > 45000) AndAlso (arHistoR(153) < 240000) AndAlso (arHistoG(153) < 130000) AndAlso (arHistoG(153) > 15000) AndAlso (arHistoB(153) > 55000) _
                                             AndAlso (arHistoB(153) < 200000) AndAlso (arHistoB(051) > 20000) Then
                resultado = 100
            ElseIf (arHistoR(153) > 20000) AndAlso (arHistoR(153) < 400000) AndAlso (arHistoG(153) > 120000) AndAlso (arHistoG(153) > 85000) AndAlso (arHistoB(153) > 55000) _
                                             AndAlso (arHistoB(153) < 200000) Then
                resultado = 100
            End If
        End If
        ' Always 0 or 100.
        Return resultado

    End Function

    REM  --------------------------------------------------------
    REM  **
    REM  **      Determina repitiendo un montón de Script
    REM  **          Si es un DNI Eletrónico Cara B
    REM  **      La prueba del DNI clásico B es la 112 a la 116
    REM  **  Corresponde al número de pruebas pasadas en agosto de 2010
    REM  --------------------------------------------------------
    Public Function EsDNieB() As Integer
        ' Up to four blocks share the same green–blue guard. The first three return as soon as
        ' their 204/205 test passes, even when the 255 test leaves 0, so a later block runs only
        ' when the earlier 204-level tests fail.
        Dim resultado As Integer = 0
        ' Example: G204 100000 with B204 85000 passes because green leads, and G204 80000 with
        ' B204 95000 also passes because the gap of 15000 is under 20000.
        If ((Math.Abs(arHistoG(204) - arHistoB(204)) < 20000) OrElse (arHistoG(204) > arHistoB(204))) Then
            If (arHistoR(204) > arHistoB(204)) AndAlso (arHistoR(204) > 200000) AndAlso (arHistoG(204) > 70000) _
                                             AndAlso (arHistoB(204) > 45000) AndAlso (arHistoR(205) < 25000) Then
                ' Each ElseIf is an alternative profile for level 255, and the first match sets
                ' 100. This first one accepts either a low red with moderate blue or a higher red
                ' with much more blue.
                If ((arHistoR(255) < 18000) AndAlso (arHistoB(255) > 80000)) OrElse ((arHistoR(255) < 90000) AndAlso (arHistoB(255) > 295000)) Then
                    resultado = 100
                ElseIf (arHistoR(255) < 2500) AndAlso (arHistoG(255) < 4000) AndAlso (arHistoB(255) > 45000) Then
                    resultado = 100
                ElseIf ((arHistoR(255) < 250) AndAlso (arHistoB(255) > 55000)) OrElse ((arHistoR(255) < 100) AndAlso (arHistoB(255) > 55000)) Then
                    resultado = 100
                ElseIf (arHistoR(255) < 250) AndAlso (arHistoB(255) < 35000) AndAlso (arHistoG(255) < 500) _
                                                AndAlso (arHistoR(255) > 0) AndAlso (arHistoB(255) > 0) AndAlso (arHistoG(255) > 0) Then
                    resultado = 100
                ElseIf (arHistoR(255) > 85000) AndAlso (arHistoB(255) > 350000) AndAlso (arHistoG(255) > 285000) _
                                                AndAlso (arHistoR(255) < 250000) AndAlso (arHistoB(255) > arHistoR(255)) Then
                    resultado = 100
                ElseIf (arHistoR(255) > 180000) AndAlso (arHistoB(255) > 350000) AndAlso (arHistoG(255) > 350000) _
                                                AndAlso (arHistoR(255) < 400000) AndAlso (arHistoB(255) > arHistoR(255)) Then
                    resultado = 100
                ElseIf (arHistoR(255) < 55000) AndAlso (arHistoB(255) > 100000) AndAlso (arHistoG(255) > 85000) _
                                                AndAlso (arHistoR(255) > 5000) AndAlso (arHistoB(255) > arHistoR(255)) Then
                    resultado = 100
                End If
                ' Returns here whether or not a 255 profile matched.
                Return (resultado)
            End If
        End If

        If (((Math.Abs(arHistoG(204) - arHistoB(204)) < 20000)) OrElse (arHistoG(204) > arHistoB(204))) Then
            ' Second profile: blue leads red at 204, all three channels are high there, and red at
            ' 205 is almost empty.
            If ((arHistoB(204) > arHistoR(204)) AndAlso (arHistoR(204) > 350000) AndAlso (arHistoG(204) > 350000) _
                                             AndAlso (arHistoB(204) > 375000) AndAlso (arHistoR(205) < 1000)) Then
                ' Taken together, the two alternatives accept R255 below 100 with B255 below
                ' 35000.
                If ((arHistoR(255) < 100) AndAlso (arHistoB(255) < 30000) OrElse ((arHistoR(255) < 100) AndAlso (arHistoB(255) < 35000))) Then
                    resultado = 100
                End If
                Return (resultado)
            End If
        End If

        If ((Math.Abs(arHistoG(204) - arHistoB(204)) < 20000) OrElse (arHistoG(204) > arHistoB(204))) Then
            If ((arHistoB(204) > arHistoR(204)) AndAlso (arHistoR(204) > 210000) AndAlso (arHistoG(204) > 350000) _
                                             AndAlso (arHistoB(204) > 375000) AndAlso (arHistoR(205) < 1000)) Then
                ' Both alternatives are the same test: R255 below 3000 and B255 above 45000.
                If ((arHistoR(255) < 3000) AndAlso (arHistoB(255) > 45000) OrElse ((arHistoR(255) < 3000) AndAlso (arHistoB(255) > 45000))) Then
                    resultado = 100
                End If
                Return (resultado)
            End If
        End If

        If ((Math.Abs(arHistoG(204) - arHistoB(204)) < 20000) OrElse (arHistoG(204) > arHistoB(204))) Then
            ' Last profile: red leads blue at 204, with blue below 75000. Unlike the blocks above,
            ' it has no early return, so a failed inner test falls through to the final Return
            ' with 0.
            If ((arHistoB(204) < arHistoR(204)) AndAlso (arHistoR(204) > 175000) AndAlso (arHistoG(204) > 35000) _
                                             AndAlso (arHistoB(204) < 75000) AndAlso (arHistoR(205) < 1000)) Then
                If (((arHistoR(255) < 100) AndAlso (arHistoB(255) < 30000)) OrElse ((arHistoR(255) < 100) AndAlso (arHistoB(255) < 35000))) Then
                    ' Rejects an almost empty blue level: B255 of 80 gives 0.
                    If (arHistoB(255) > 100) Then
                        resultado = 100
                    End If
                ElseIf ((arHistoR(255) > 250000) AndAlso (arHistoB(255) > 300000)) Then
                    resultado = 100
                End If
            End If
        End If
        Return (resultado)
    End Function

    REM  --------------------------------------------------------
    REM  **
    REM  **      Determina repitiendo un montón de Script
    REM  **          La prueba del Permiso de Conducir clásico B es la 102
    REM  **  Corresponde al número de pruebas pasadas en agosto de 2010
    REM  --------------------------------------------------------
    Public Function EsPermisoConducirB() As Integer
        ' A single conjunction in which all five limits must hold. Example: R255 450000, G255
        ' 300000, B255 420000, R153 30000 and R204 60000 give 100, but R153 of 40000 gives 0
        ' because the limit is strict.
        Dim resultado As Integer = 0
        If (arHistoR(255) > 400000) AndAlso (arHistoG(255) > 275000) AndAlso (arHistoB(255) > 400000) _
                                         AndAlso (arHistoR(153) < 40000) AndAlso (arHistoR(204) > 50000) Then
            resultado = 100
        End If
        Return resultado
    End Function

    REM  --------------------------------------------------------
    REM  **
    REM  **      Determina repitiendo un montón de Script
    REM  **          Si es un DNI Rojo Cara A
    REM  **      La prueba del DNI clásico A es la 107 a la 111
    REM  **  Corresponde al número de pruebas pasadas en agosto de 2010
    REM  --------------------------------------------------------
    Public Function EsDNiRojoA() As Integer
        Dim resultado As Integer = 0
        ' Branches are tried in order and any match gives 100. This first one needs all three
        ' channels above 95000 at level 51 as well as high counts at 204.
        If (arHistoR(204) > 300000) AndAlso (arHistoG(204) > 175000) AndAlso (arHistoB(204) > 95000) _
                                         AndAlso (arHistoR(051) > 95000) AndAlso (arHistoG(051) > 95000) AndAlso (arHistoB(051) > 95000) Then
            resultado = 100
        ElseIf (arHistoR(204) > 90000) AndAlso (arHistoG(204) > 140000) AndAlso (arHistoB(204) > 95000) _
                                         AndAlso (arHistoR(153) < 36000) AndAlso (arHistoG(153) < 85000) AndAlso (arHistoB(153) > 38000) Then
            resultado = 100
        ElseIf (arHistoR(051) < 45000) AndAlso (arHistoG(204) > 390000) AndAlso (arHistoB(204) < 300000) Then
            resultado = 100
        ElseIf (arHistoR(051) < 45000) AndAlso (arHistoG(204) > 390000) AndAlso (arHistoB(204) < 300000) Then
            resultado = 100
        ElseIf ((arHistoR(255) < 10000) AndAlso (arHistoG(255) < 10000) AndAlso (arHistoB(255) < 10000)) Then
            If (arHistoG(204) > 100000) AndAlso (arHistoG(051) > 95000) Then
                resultado = 100
            ElseIf (arHistoG(204) > 50000) AndAlso (arHistoG(204) < 100000) AndAlso (arHistoG(051) < 55000) Then
                resultado = 100
            End If
        End If

        Return resultado
    End Function

    REM  --------------------------------------------------------
    REM  **
    REM  **      Determina repitiendo un montón de Script
    REM  **          Si es un DNI Rojo Claro Cara A
    REM  **      La prueba del DNI clásico A es la 107 a la 111
    REM  **  Corresponde al número de pruebas pasadas en agosto de 2010
    REM  --------------------------------------------------------
    Public Function EsDNiRojoClaro() As Integer
        Dim resultado As Integer = 0
        ' Has the same gate shape as the first gate of EsDNieA, with tighter limits: blue at 102
        ' above 90000 in the first group, and green at 204 below 380000 and blue at 204 below
        ' 195000 in the second.
        If ((Math.Abs(arHistoG(204) - arHistoR(204)) < 10000) OrElse (arHistoG(204) > arHistoR(204))) AndAlso (arHistoR(204) > arHistoB(204)) AndAlso (arHistoB(102) > 90000) _
                                         OrElse ((arHistoR(204) > 220000) AndAlso (arHistoG(204) > 150000) AndAlso (arHistoG(204) < 380000) AndAlso (arHistoB(204) > 95000) AndAlso (arHistoB(204) < 195000) AndAlso (arHistoR(051) < 55000)) Then
            If (arHistoB(051) > arHistoG(051)) Then
                ' Parsed as G051 > R051 OrElse (G051 < 33000 AndAlso B051 < 50000). Example: G051
                ' 30000, R051 35000 and B051 45000 give 100 through the second part.
                If (arHistoG(051) > arHistoR(051) OrElse (arHistoG(051) < 33000) AndAlso (arHistoB(051) < 50000)) Then
                    resultado = 100
                End If
            End If
        End If
        Return resultado
    End Function

End Class

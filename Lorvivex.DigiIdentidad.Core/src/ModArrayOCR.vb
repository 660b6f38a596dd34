Module ModArrayOCR

#Region "Constantes DNI30"
#End Region

#Region "Enumeraciones DNI30"

    ''' <summary>
    ''' The digits in each member name are the zero-based indices of the three lines that hold
    ''' "&lt;". Only ArrayOCRDesestructCompletoeDni30 assigns these values, and the Array9 members
    ''' apply only to arrays of exactly nine lines.
    ''' </summary>
    Public Enum TiposArrayDesectructuradoeDNI30
        ''' <summary>
        ''' No reconocido (El array no pertenece a una estructura conocida)
        ''' </summary>
        ''' <remarks></remarks>
        Desconcocido = 0

        ''' <summary>
        ''' Array contiene 9 elementos y la primera de las 3 líneas de código icaoen las posiciones 1,2 y 3 del array
        ''' </summary>
        ''' <remarks></remarks>
        Array9Icaoen123 = 1

        ''' <summary>
        ''' Array contiene 9 elementos y la primera de las 3 líneas de código icaoen las posiciones 2,3 y 4 del array
        ''' </summary>
        ''' <remarks></remarks>
        Array9Icaoen234 = 2

        ''' <summary>
        ''' Array contiene 9 elementos y la primera de las 3 líneas de código icaoen las posiciones 3,4 y 5 del array (
        ''' </summary>
        ''' <remarks></remarks>
        Array9Icaoen345 = 3

        ''' <summary>
        ''' Array contiene 9 elementos y la primera de las 3 líneas de código icaoen las posiciones 0,7 y 8 del array (
        ''' </summary>
        ''' <remarks></remarks>
        Array9Icaoen078 = 4

        ''' <summary>
        ''' Array completo con las posiciones 0,1 y 2 contenidas codigo Icao en orden inverso
        ''' </summary>
        ''' <remarks></remarks>
        ArrayIcaoen012Invertido = 5

    End Enum

#End Region

    ''' <summary>
    ''' Comprueba, desde un array de texto, la estructura de 3 líneas con código icaoen las posiciones 0,1 y 2
    ''' Si pertenecen las 3 al mismo documento que el array se considera desestructurado
    ''' En caso de el array la suma caracteres de las 3 lineas menor de 40 caracteres se pedirá volver a escanear
    ''' </summary>
    ''' <remarks></remarks>
    Public Function ArrayOCRDesectructurado(ByVal pArrOCR() As String) As Boolean

        'Colocamos el valor por defecto como desestructurado y retornamos falso si las líneas de código no pertenecen al mismo
        Dim resu As Boolean
        Dim intMaxIndice As Integer

        ' Despite the summary, the code checks the last three lines, not the first three. The
        ' array needs at least three elements, because those indices are read without a length
        ' check. Fourteen or more lines (upper bound 13) are always reported as destructured.
        ' False is returned only for a shorter array whose last three lines all contain "<".
        intMaxIndice = pArrOCR.GetUpperBound(0)
        If intMaxIndice >= 13 Then
            resu = True
        Else
            If pArrOCR(intMaxIndice).Contains("<") = False OrElse pArrOCR(intMaxIndice - 1).Contains("<") = False OrElse pArrOCR(intMaxIndice - 2).Contains("<") = False Then
                'Falla alguna de las 3 lineas icaoen
                resu = True
            Else
                resu = False
            End If
        End If

        Return resu

    End Function

    Public Function EstaVolteado180Grados(ByVal pArrOCR() As String) As Boolean

        Dim blnResult As Boolean = False
        Dim intMaxArr As Integer

        intMaxArr = pArrOCR.GetUpperBound(0)

        ' At least four lines are required. The result is True only when the first line contains
        ' ")" or the second or third line contains "))", and the second-to-last line does not
        ' contain "<<". Every other case returns False.
        If intMaxArr >= 3 Then

            If pArrOCR(0).Contains(")") OrElse pArrOCR(1).Contains("))") OrElse pArrOCR(2).Contains("))") Then

                If pArrOCR(intMaxArr - 1).Contains("<<") Then
                    blnResult = False
                Else
                    blnResult = True
                End If

            End If

        End If

        Return blnResult

    End Function

    Public Function LimpiarLineasNulasArray(ByVal arrOrig() As String) As String()

        'Elimina las líneas sin contenido
        Dim s() As String = Nothing
        Dim i As Integer = 0

        ' Only spaces are removed for the emptiness test, so a line holding just tabs is kept and
        ' becomes an empty string after Trim. If no line has content, Nothing is returned rather
        ' than an empty array.
        For n As Integer = 0 To arrOrig.GetUpperBound(0)
            If arrOrig(n).Replace(" ", "").Length > 0 Then
                ReDim Preserve s(i)
                s(i) = arrOrig(n).Trim
                i = i + 1
            End If
        Next n
        Return s
    End Function

    Public Function LimpiarFinallongitud1Array(ByVal arrOrig() As String) As String()

        'Elimina las líneas sin contenido
        Dim s() As String = Nothing
        Dim i As Integer = 0

        ' i is the number of trailing lines dropped. At least two lines are required. Lengths are
        ' taken before Trim, so a lone space counts as one character. Example with five lines: if
        ' only the last has length 1, i = 1 and indices 0 to 3 are kept. If only the
        ' second-to-last has length 1, i = 2 and indices 0 to 2 are kept, so the last line is
        ' dropped whatever its length. If both have length 1, i = 2 and indices 0 to 2 are kept.
        If arrOrig(arrOrig.GetUpperBound(0)).Length = 1 Then
            i = i + 1
        End If

        If arrOrig(arrOrig.GetUpperBound(0) - 1).Length = 1 Then
            i = 2
        End If

        For n As Integer = 0 To arrOrig.GetUpperBound(0) - i
            ReDim Preserve s(n)
            s(n) = arrOrig(n).Trim
        Next

        Return s
    End Function

    Public Function ArrayValidoPConducirAntiguo(ByVal arrOrig() As String) As Boolean

        Dim strLinea As String
        Dim hayLineasPocosCaracteres As Integer = 0
        Dim bolOK As Boolean = True

        For n As Integer = 0 To arrOrig.GetUpperBound(0)

            strLinea = arrOrig(n).Replace(" ", "")

            ' Spaces are removed first, so "A B" counts as two characters. Which strings count as
            ' consonant-only is decided by EsCadenaSoloLetrasConsonantes.
            If strLinea.Length <= 2 OrElse ModFuncionesCadenas.EsCadenaSoloLetrasConsonantes(strLinea) Then
                hayLineasPocosCaracteres += 1
            End If

        Next

        ' Two lines or fewer are always invalid. Three or four lines are invalid when at least two
        ' of them are short. Five or more lines are always valid, whatever their content.
        If arrOrig.Length <= 2 Then
            bolOK = False
        ElseIf arrOrig.Length <= 4 AndAlso hayLineasPocosCaracteres >= 2 Then
            bolOK = False
        End If

        Return bolOK

    End Function

    ''' <summary>
    ''' Comprueba que la estructura del array ocr corresponde a un eDNI30 invertido ( en formato ICAO )
    ''' </summary>
    ''' <remarks></remarks>
    Public Function ArrayOCRInvertidoCompletoeDni30(ByVal pArrOCR() As String) As Boolean

        'Colocamos el valor por defecto como desestructurado y retornamos falso si las líneas de código no pertenecen al mismo
        Dim resu As Boolean


        ' An upper bound of 11 means twelve lines. Shorter arrays need at least three elements,
        ' since indices 0 to 2 are read directly.
        If pArrOCR.GetUpperBound(0) >= 11 Then
            'En caso de que sean 12 lineas o más, el array corresponde a un eDNI completo
            resu = False
        Else
            'En caso de que sean menos lineas podrían ser las 3 últimas icaoen de un eDNI
            If pArrOCR(0).Contains("<") = True AndAlso pArrOCR(1).Contains("<") = True AndAlso pArrOCR(2).Contains("<") = True Then
                resu = True
            Else
                resu = False
            End If
        End If


        Return resu

    End Function

    ''' <summary>
    ''' Comprueba, desde un array de texto, la estructura de 3 líneas con código icaoen las posiciones 0,1 y 2
    ''' Si pertenecen las 3 al mismo documento que el array se considera desestructurado
    ''' En caso de el array la suma caracteres de las 3 lineas menor de 40 caracteres se pedirá volver a escanear
    ''' </summary>
    ''' <remarks></remarks>
    Public Function ArrayOCRDesestructCompletoeDni30(ByVal pArrOCR() As String) As TiposArrayDesectructuradoeDNI30


        'Éste método sólo se ejecutará cuando sea seguro de que se trata de un eDNI30. Comprueba la estructura que éste array
        'ha tenido como consecuencia de la escasez de caracteres del área accesible a traves del escáner.


        'Colocamos el valor por defecto como desestructurado y retornamos falso si las líneas de código no pertenecen al mismo
        Dim resultado As TiposArrayDesectructuradoeDNI30
        Dim intMaxIndice As Integer

        'En estos arrays puede haber vacíos que deberían estar en los extremos y es mejor insertarlos que no eliminarlos.


        'Comprobar primero si se trata de un array invertido en formato ICAO
        If ArrayOCRInvertidoCompletoeDni30(pArrOCR) Then
            Return TiposArrayDesectructuradoeDNI30.ArrayIcaoen012Invertido
        End If

        intMaxIndice = pArrOCR.GetUpperBound(0)

        If intMaxIndice > 8 Then
            'Es desconocida la estructura de este array ICAO generado
            resultado = TiposArrayDesectructuradoeDNI30.Desconcocido
        ElseIf intMaxIndice = 8 Then
            'Comprobamos si se trata de una estructura conocida.
            If pArrOCR(2).Contains("<") AndAlso pArrOCR(3).Contains("<") AndAlso pArrOCR(4).Contains("<") Then
                resultado = TiposArrayDesectructuradoeDNI30.Array9Icaoen234
            ElseIf pArrOCR(1).Contains("<") AndAlso pArrOCR(2).Contains("<") AndAlso pArrOCR(3).Contains("<") Then
                resultado = TiposArrayDesectructuradoeDNI30.Array9Icaoen123
            ElseIf pArrOCR(0).Contains("<") AndAlso pArrOCR(7).Contains("<") AndAlso pArrOCR(8).Contains("<") Then
                resultado = TiposArrayDesectructuradoeDNI30.Array9Icaoen078
            ElseIf pArrOCR(3).Contains("<") AndAlso pArrOCR(4).Contains("<") AndAlso pArrOCR(5).Contains("<") Then
                'Comprobamos si se trata de una estructura conocida.
                resultado = TiposArrayDesectructuradoeDNI30.Array9Icaoen345
            Else
                'Es otro case no tenido en cuenta
                resultado = TiposArrayDesectructuradoeDNI30.Desconcocido
            End If
        Else
            'No se tiene en cuenta ninguna estructura menor todavía
            resultado = TiposArrayDesectructuradoeDNI30.Desconcocido
        End If

        Return resultado

    End Function

    ''' <summary>corrige errores profundos
    ''' 
    ''' </summary>
    ''' <param name="arrOrig"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ArrayDatosCorregirPadresDivididoseDNI30(arrOrig() As String) As String()
        'La cadena puede estar dividida a la mitad en el caso de que la parte izquierda sea muy grande. En ese caso, no tiene salto de línea y la terminación de ambas mitades llega a afectar a la longitud permitida en la posición que las almacena
        'Las condiciones son:
        '1.- La última línea sin "/" ha de terminar con ese caracter o Í
        '2.- La penúltima línea ha de contenerlo al inicio.
        Dim resultadoArray() As String = Nothing
        Dim intMaxArrayOCRAcuse As Integer = 0
        Dim strLineaMenosUno As String
        Dim bolContinuar As Boolean = True

        intMaxArrayOCRAcuse = arrOrig.GetUpperBound(0)
        strLineaMenosUno = arrOrig(intMaxArrayOCRAcuse - 1).Trim

        If Not arrOrig(intMaxArrayOCRAcuse).Contains("/") Then
            If strLineaMenosUno.EndsWith("/") OrElse strLineaMenosUno.EndsWith(" Í") OrElse strLineaMenosUno.EndsWith(" I") Then
                'Se unen la linea -1 y la últimas 
                arrOrig(intMaxArrayOCRAcuse - 1) = arrOrig(intMaxArrayOCRAcuse - 1) & " " & arrOrig(intMaxArrayOCRAcuse)
                GoTo DescartarUltima
            End If
        End If


        ' The "/" test here uses the untrimmed second-to-last line, while the province lookup uses
        ' the trimmed text. A second-to-last line that is a key of Diccionarios.Provincias is
        ' never merged by this rule.
        If Not arrOrig(intMaxArrayOCRAcuse - 1).Contains("/") Then
            If arrOrig(intMaxArrayOCRAcuse).StartsWith("/") OrElse arrOrig(intMaxArrayOCRAcuse).StartsWith(" Í ") Then
                If Not Diccionarios.Provincias.ExisteClave(strLineaMenosUno) Then
                    'La última no tiene caracteres de split y la anterior si
                    'Se unen la linea -1 y la últimas 
                    arrOrig(intMaxArrayOCRAcuse - 1) = arrOrig(intMaxArrayOCRAcuse - 1) & " " & arrOrig(intMaxArrayOCRAcuse)
                    GoTo DescartarUltima
                End If
            End If
        End If

        'Si se ha llegado hasta aquí no ha habido que unir las dos últimos lineas
        bolContinuar = False
        'Así que no ha hecho falta corregir el array, por lo que le asignamos el mismo array de entrada al de salida
        'y así no procesarlo más.
        resultadoArray = arrOrig

' bolContinuar stays True only when a GoTo lands here. Falling through sets it to False first, so
' resultadoArray is rebuilt only after a merge.
DescartarUltima:
        'Hay que descartar la última posición por estar ya unida a la anterior
        If bolContinuar Then
            ReDim resultadoArray(intMaxArrayOCRAcuse - 1)

            For n = 0 To intMaxArrayOCRAcuse - 1
                resultadoArray(n) = arrOrig(n).Trim
            Next
        End If

        Return resultadoArray

    End Function


End Module

''' <summary>
''' Para búsqueda exhaustiva a partir del nombre, este objeto surge para poder guardar todas las ingos obtenidas de una dirección
''' </summary>
''' <remarks></remarks>
Friend Class Class_Direccion

    ''' <summary>
    ''' Dirección extraida de los datos del repositorio
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property _Direccion As String
    ''' <summary>
    ''' Ej:C (Calle), PS (Plaza)
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property CodigoVia As String = ""
    ''' <summary>
    ''' Nombre de la vía. Requerido
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property NombreVia As String = ""
    ''' <summary>
    ''' Ej: 14 Bis, special, clase a (cuando es un número con letras),...
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property NumeroVia As String = ""
    ''' <summary>
    ''' Letras indicadoras de área. Ej: BL G-S
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Bloque As String = ""
    ''' <summary>
    ''' Ej: EZ 2O
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Escalera As String = ""
    ''' <summary>
    ''' Ej: E3 4O 5-D
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Piso As String = ""
    ''' <summary>
    ''' Ej: 37 11K &#8470;7
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Puerta As String = ""
    ''' <summary>
    ''' En este string guardaremos los datos de la dirección que no se curcen en el resto de parámetros
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property RestoNoCodificado As String = ""
    ''' <summary>
    ''' En esta variable se devuelve la confianza en los resultaos obtenidos durante el proceso de búsuqeda del nombre.
    ''' Se irá incrementando su valor en cada resolución que torne con la búsqeda mientras no haya conflictos que le hagan reducir su valor
    ''' Este dato es muy importante pues creo que sera de gran ayuda para que el recolhido de direcciones comunes por el sintagmático sea un éxito
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property IndiceConfianza As Integer = 100
    ''' <summary>
    ''' Filled only when the address contains a space. DividirDireccion reads it directly.
    ''' </summary>
    Dim arrpartes() As String

    Public Sub New(ByVal Direccion As String)
        ' Leading and trailing spaces are removed first, so a single word with padding is still
        ' treated as having no spaces.
        _Direccion = Trim(Direccion)
    End Sub

    ''' <summary>
    ''' Función central para obtener la dirección estructurada
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ObtenerDirecciónEstructurada()

        Try
            ' No inner space means the address is parsed character by character. Otherwise it is
            ' parsed word by word.
            If String.IsNullOrEmpty(_Direccion) Then
                IndiceConfianza = 0
                Exit Sub
            End If
            If _Direccion.IndexOf(" ") < 0 Then
                '1. Los datos de la dirección no están separados por espacios
                SepararConEspacios()
            Else
                '2. Los datos de la dirección contienen algún espacio dividiendo campos
                arrpartes = _Direccion.Split(" ")
                If arrpartes.Length = 1 Then
                    IndiceConfianza = 0
                    Exit Sub
                End If
                DividirDireccion()
            End If
            Exit Sub
        Catch ex As Exception
            ' Any exception sets confidence to 0. Fields filled before the failure keep their
            ' values.
            IndiceConfianza = 0
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Función utilizada cuando los datos de la dirección vienen sin espacios
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SepararConEspacios()
        'En estos casos se suele añadir un solo string sin caracteres de separación. El método a seguir es el siguiente:
        '   1 - Intentar decidir el código de la vía.
        '   2 - Si lo consigo:
        '       2a - Seguir añadiendo caracteres al string de dirección, buscando el nombre de dicha vía
        '   3 - Seguir con el número de la vía y el resto no codificado
        Dim ik As Integer = 0
        Dim sig As Char
        Dim iInd As Integer = 1
        For ik = 0 To _Direccion.Length - 1
            sig = _Direccion.Chars(ik)
            Select Case iInd
                Case 1
                    'Búsqueda del código via
                    IndiceConfianza = DecidirCodigoVia(_Direccion.Substring(0, ik + 1))
                    If IndiceConfianza > 0 Then
                        iInd += 1
                    Else
                        If ik = 3 Then
                            iInd += 1
                            ik = 0
                        End If
                    End If
                Case 2
                    'Búsqueda del nombre de la vía
                    If Char.IsDigit(sig) Then
                        If Not String.IsNullOrEmpty(NombreVia) Then
                            NumeroVia = sig
                            iInd += 1
                        Else
                            NombreVia = sig
                        End If
                    Else
                        NombreVia = Trim(NombreVia & sig)
                    End If
                Case 3
                    'Obtención del número de la vía
                    If Char.IsLetter(sig) Then
                        RestoNoCodificado = sig
                        iInd += 1
                    Else
                        NumeroVia = Trim(NumeroVia & sig)
                    End If
                Case 4
                    'Obtención del resto no codificado
                    RestoNoCodificado = Trim(RestoNoCodificado & sig)
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Con este método se realizan todas las gestiones cuando los datos de la dirección están separados por espacios
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub DividirDireccion()
        Dim iIndice As Integer = 0
        iIndice = ObtenerCodigoVia(Trim(arrpartes(0)))
        iIndice = ObtenerNombreVia(iIndice)
        'Extraer el resto de partes de la dirección
        If iIndice > 0 Then
            ' Bloque receives the same leftover text as RestoNoCodificado.
            RestoNoCodificado = ObtenerRestoNoCodificado(iIndice)
            Bloque = RestoNoCodificado
        End If
    End Sub

    ''' <summary>
    ''' Always returns 1, whatever sCad holds, so the first word is always taken as the street code
    ''' and the name search always starts at the second word.
    ''' </summary>
    Private Function ObtenerCodigoVia(ByVal sCad As String) As Integer
        ObtenerCodigoVia = 1
        AsignarCodigoVia(sCad)
    End Function

    Private Sub AsignarCodigoVia(ByVal sCad As String)
        'Asignar el código via obtenido
        IndiceConfianza = DecidirCodigoVia(sCad)
    End Sub
    ''' <summary>
    ''' Función para decidir si en la primera palabra existe un código de vía.
    ''' </summary>
    ''' <param name="sCad"></param>
    ''' <returns>
    ''' Retorna 0 si no se ha obtenido un código de vía correcto.
    ''' Retorna 100 si si que hay un código de vía décifrado a través de parámetro sCad. 
    ''' </returns>
    ''' <remarks></remarks>
    Private Function DecidirCodigoVia(ByVal sCad As String) As Integer
        'Función para decidir que en la primera palabra existe un código de vía.
        'El indicador de confianza puede ser 0 (no hay código de vía) o 100 (hay un código de vía)
        If String.IsNullOrEmpty(sCad) Then
            ' An empty string is the only input that yields 0; every non-empty code below yields
            ' 100.
            DecidirCodigoVia = 0
            Exit Function
        End If
        If sCad = "C" OrElse sCad = "V" Then
            CodigoVia = sCad
            DecidirCodigoVia = 100
        ElseIf sCad = "D" Then
            ' "D" is stored as code "C", not kept as given.
            CodigoVia = "C"
            DecidirCodigoVia = 100
        Else
            'Si en la primera palabra hay un código diferente de C o de V. Inmediatamente anotaremos ese valor en código de vía
            'porque o hay un error en la lectura de la Base de Datos o porque ha aparecido o aparecerá en otra ocasión más adelante
            CodigoVia = sCad
            ' Any other code is kept verbatim with full confidence, so this function never rejects
            ' a non-empty first word.
            DecidirCodigoVia = 100
        End If
    End Function

    ''' <summary>
    ''' Obtener el nombre de la vía. Es decisivo que muchos campos sean debidamente separados con espacios para poder extraer la información correcta
    ''' </summary>
    ''' <returns>
    ''' Índice de la siguiente parte a tratar, o -1 si no quedan más partes.
    ''' IndiceConfianza indica los grados de aciertos:
    ''' 100 no avisa de posible error
    ''' 25 hay probabilidad de que el nombre de la vía no haya sido predicho correctamente
    ''' </returns>
    ''' <remarks></remarks>
    Private Function ObtenerNombreVia(ByVal intIndiceArray As Integer) As Integer
        Dim i As Integer = intIndiceArray
        ' Holds the upper bound as text; the comparisons with i convert it back to a number.
        Dim n As String = arrpartes.GetUpperBound(0)
        Dim sCad As String = arrpartes(i)
        'Comenzar a buscar en la parte siguiente
        If Not EsCadenaSoloLetras(sCad) AndAlso sCad.Length > 2 Then
            'Si el número de la vía está pegado al nombre. Esta es una rutina conflictiva cuyo funcionamiento no llega al 100% de efectividad
            'Lo que hace es comprobar si la última letra de la cadena es un número.
            'En caso de que esto suceda, entonces extraerá hasta 2 números del final de la cadena e introducirá en NumeroVia.
            Dim sIt As Char = sCad.Chars(sCad.Length - 1)
            ' Only the last two digits are split off. "MAYOR12" gives name "MAYOR" and number
            ' "12", but "MAYOR123" gives name "MAYOR1" and number "23".
            If Char.IsDigit(sIt) And sCad.Length > 3 Then
                'Buscar los últimos números
                NumeroVia = sIt
                sCad = sCad.Substring(0, sCad.Length - 1)
                ' After one character is removed, at least three remain, so this read stays in
                ' range.
                sIt = sCad.Chars(sCad.Length - 1)
                If Char.IsDigit(sIt) Then
                    NumeroVia = sIt & NumeroVia
                    sCad = sCad.Substring(0, sCad.Length - 1)
                Else
                    sCad = sCad
                End If
                i += 1
                NombreVia = sCad
                If i > n Then i = -1
                ' This early return skips the loop below, so later words are never added to the
                ' street name.
                Return i
            Else
                'Error.
                IndiceConfianza = 25
            End If
        End If
        'Bucle hasta encontrar un numero
        i += 1
        Dim sData As String = ""
        Do Until i > n
            sData = arrpartes(i)
            ' Empty parts, produced by consecutive spaces, are skipped.
            If Not String.IsNullOrEmpty(sData) Then
                ' The first fully numeric word ends the name. Example: "C GRAN VIA 12 P3 B" gives
                ' name "GRAN VIA", number "12", and the search then continues at "P3".
                If IsNumeric(sData) Then
                    NumeroVia = Trim(NumeroVia & " " & arrpartes(i))
                    i += 1
                    Exit Do
                ElseIf sData.Length = 1 Then
                    If IsNumeric(sData) Then
                        IndiceConfianza = 25
                        NumeroVia = sData
                        i += 1
                        Exit Do
                    Else
                        'El nombre por lo visto es de una sola letra y que es antenecedido por espacios. Ej: A Perez
                        sCad &= (" " & sData)
                    End If
                ElseIf sData <> "UUZ" AndAlso EsCadenaSoloLetras(sData.Replace("(", "").Replace(")", "")) Then 'Con esto me aseguro que no sean paréntesis
                    'Añadir con espacio una palabra más si esta palabra sólo contiene letras y que sea nombre de calle
                    sCad &= (" " & sData)
                    'Me cubro del caso con medidas de calles de muchos espacios. Ej:CRTA   CORDOBA KM 32
                ElseIf sData.Length < 4 Then
                    If IsNumeric(sData) Then
                        'Se trata de un número
                        'Podría ser el inicio del nombne de la calle y tu número
                        IndiceConfianza = 25
                        NumeroVia = sData
                        i += 1
                        Exit Do
                    Else
                        'Se trata de la continuación de una palabra de la calle seguramente sin espacios hasta llegar al número
                        sCad &= (" " & sData)
                    End If
                Else
                    'Antes de dar por vacíado los resultados y dejar de buscar más, miraría una palabra más tanto para el número como para la palabra
                    IndiceConfianza = 25
                    ' A long mixed word is still added to the name, with lower confidence, and the
                    ' search goes on.
                    sCad &= (" " & sData)
                End If
            End If
            i += 1
        Loop
        NombreVia = Trim(sCad)
        ' -1 tells DividirDireccion that nothing is left, so the remainder step is skipped.
        If i > n Then i = -1 'Con esto me aseguro que cuando no haya más datos en el array, no habrá que seguir iterando sobre él
        Return i
    End Function

    Private Function ObtenerRestoNoCodificado(ByVal iIndice As Integer) As String
        Dim sResto As String = "" 'Variable que completaremos con el resto de datos
        Dim s As String = "" 'Variablr de lectura de indexData
        'Localizar resto = RestoNoCodificado | Piso | Puerta
        For i As Integer = iIndice To arrpartes.GetUpperBound(0)
            'Estructurará todos los datos
            s = arrpartes(i).ToUpper
            ' Only the first word starting with P fills Piso, including words such as "PUERTA".
            ' Later ones go to the leftover text.
            If s.StartsWith("P") AndAlso String.IsNullOrEmpty(Piso) Then
                ' A bare "P" leaves Piso empty, so the next P word may still fill it.
                Piso = s.Substring(1, s.Length - 1)
            ElseIf s = "IZ" AndAlso String.IsNullOrEmpty(Escalera) Then
                Escalera = s
            ElseIf s.Length = 1 Then
                ' The first single letter becomes Puerta and the first single non-letter becomes
                ' Piso. Further single letters go to the leftover text.
                If String.IsNullOrEmpty(Puerta) AndAlso EsCadenaSoloLetras(s) Then
                    Puerta = s
                ElseIf String.IsNullOrEmpty(Piso) AndAlso Not EsCadenaSoloLetras(s) Then
                    Piso = s
                ElseIf String.IsNullOrEmpty(Bloque) AndAlso Not EsCadenaSoloLetras(s) Then
                    ' Bloque is still empty at this point, so any further single non-letter goes
                    ' to the leftover text.
                    sResto &= (" " & s)
                ElseIf EsCadenaSoloLetras(s) Then
                    sResto &= (" " & s)
                End If
            Else
                sResto &= (" " & s)
            End If
        Next
        sResto = Trim(sResto)
        Return sResto
    End Function

End Class

Imports Lorvivex.DigiIdentidad.Core

Namespace DigiIdentidad.EditorDeDiccionarios
Friend Class OperacionesMasivasSobreDiccionariosGenericos

    Private Property Dicc As IDiccionarioGenerico

    Public Sub New(Diccionario As IDiccionarioGenerico)
        Me.Dicc = Diccionario
    End Sub

#Region "Sustitucion"


    ''' <summary>
    ''' For each key, every spelling made by swapping caracter1 and caracter2 is added as a
    ''' correction of that key.
    ''' </summary>
    Public Sub Sustitucion(caracter1 As Char, caracter2 As Char)


        'Para cada clave del diccionario
        For Each klave In Me.Dicc.ObtenerArrayDeClaves


            'Obtenemos las combinaciones a partir del caracter que estamos sustituyendo.
            For Each combinacion In CalcularPosibles(caracter1, caracter2, klave)

                'Como la klave ya existe no podemos sustituirla por ella misma. Lo comprobamos


                If combinacion <> klave Then
                    'Esta nueva combinacion es efectivamente una nueva correccion
                    Me.Dicc.AnadirNuevaCorreccion(klave, combinacion)

                End If

            Next


            'Para cada correccion de la clave actual
            For Each correccion In Me.Dicc.ObtenerArrayDeCorrecciones(klave)

                'Obtenemos las combinaciones a partir del caracter que estamos sustituyendo.
                For Each combinacion In CalcularPosibles(caracter1, caracter2, correccion)

                    'No podemos donodear correccion con correccion,
                    'eso provocaria añadir como correccion la propia entrada del diccionario
                    If combinacion <> klave Then
                        'Esta nueva combinacion es efectivamente una nueva correccion
                        Me.Dicc.AnadirNuevaCorreccion(klave, combinacion)

                    End If
                Next

            Next

        Next

    End Sub

    ''' <summary>
    ''' Each occurrence of either character becomes a slot that is filled with both, so n
    ''' occurrences give 2^n strings. Example: 'b','v' on "vaca" gives "#aca", then "baca" and
    ''' "vaca".
    ''' </summary>
    Private Function CalcularPosibles(caracter1 As Char, caracter2 As Char, palabra As String) As List(Of String)

        Dim posibles As New List(Of String)

        posibles.Add(caracter1)
        posibles.Add(caracter2)

        ' creamos una queue para los resultados
        Dim queue As New Queue(Of String)

        'creamos una variable con el valor de sustitucion para las incognitas,
        ' Intentaremos poner en esta variable un caracter que no pueda pertencer a la palabra
        ' para no liar  incipientemente
        Dim sust = "#"

        Dim queNos_ocupa As String = palabra

        'sustituimos cada caracter presente en el array de posibles por el caracter #
        For Each carac In posibles
            ' Only letters in the characters' own case become slots; the rest keep their case.
            queNos_ocupa = queNos_ocupa.Replace(carac, sust)
        Next

        ' The set merges repeats, for example when both characters differ only in case.
        Dim resultado As New HashSet(Of String)

        queue.Enqueue(queNos_ocupa)

        Do While queue.Count <> 0
            Dim ocupado = queue.Dequeue

            ' No slot is left, so the string is complete.
            If Not ocupado.Contains(sust) Then
                resultado.Add(ocupado)
            Else
                ' Splits at the first slot only. Each dequeue fills one slot and queues two
                ' strings.
                Dim parte1 As String = ocupado.Substring(0, ocupado.IndexOf(sust))
                Dim parte2 As String = ocupado.Substring(ocupado.IndexOf(sust) + 1, ocupado.Length - ocupado.IndexOf(sust) - 1)

                'Para cada palabra posible
                For Each carac In posibles
                    Dim nuevoElemntoQueue = parte1 & carac & parte2


                    queue.Enqueue(nuevoElemntoQueue)
                Next
            End If
        Loop

        ' The word itself is left out, so it is never added as its own correction.
        Return (From elem In resultado Where elem <> palabra).ToList


    End Function

#End Region

#Region "Supresion de espacios"

    ''' <summary>
    ''' Adds the space-free form of keys that contain spaces, and of their corrections, under the
    ''' same key. The form is skipped where it equals the key.
    ''' </summary>
    Public Sub SupresionEspacios()
        'Para cada klave del diccionario

        For Each klave In Me.Dicc.ObtenerArrayDeClaves
            'Si la klave contiene espacios la analizamos


            If klave.Contains(" ") Then
                'Obtenemos las combinaciones sin espacios
                For Each combinacion In CalcularCombinacionesEspacios(klave)

                    'Como la klave ya existe no podemos sustituirla por ella misma. Lo comprobamos
                    If combinacion <> klave Then
                        'Esta nueva combinacion es efectivamente una nueva correccion
                        Me.Dicc.AnadirNuevaCorreccion(klave, combinacion)

                    End If

                Next
            End If

            'Para cada correccion de la clave actual
            For Each correccion In Me.Dicc.ObtenerArrayDeCorrecciones(klave) _
                .Where(Function(f) f.Contains(" "))

                'Obtenemos las combinaciones sin espacios
                For Each combinacion In CalcularCombinacionesEspacios(correccion)

                    'Como podriamos sustituier la referencia por la correccion,
                    'no podemos hacerlo por la propia entrada del diccionario
                    If combinacion <> klave Then
                        'Esta nueva combinacion es efectivamente una nueva correccion
                        Me.Dicc.AnadirNuevaCorreccion(klave, combinacion)

                    End If

                Next
            Next


        Next
    End Sub

    ''' <summary>
    ''' Always returns exactly one string, with every ordinary space removed: "la rioja" gives
    ''' "larioja". Tabs are kept.
    ''' </summary>
    Private Function CalcularCombinacionesEspacios(palabra As String) As List(Of String)

        Dim nuevas_correcciones = New List(Of String)({palabra.Replace(" ", String.Empty)})

        Return nuevas_correcciones

    End Function

    ''' <summary>
    ''' Removes only corrections that contain a space. Keys with spaces are kept.
    ''' </summary>
    Public Sub SupresionEspaciosCorrecciones()
        'Para cada klave del diccionario
        For Each klave In Me.Dicc.ObtenerArrayDeClaves


            'Para cada correccion de la clave actual
            For Each correccion In Me.Dicc.ObtenerArrayDeCorrecciones(klave)

                If correccion.Contains(" ") Then
                    Me.Dicc.EliminarCorreccion(klave, correccion)

                End If

            Next

        Next

    End Sub

#End Region

End Class
End Namespace

Module ModFuncionesNombresArchivos

    ''' <summary>
    ''' DeducirNombreReverso- Crea el nombre del reverso a partir del path del archivo del Anverso
    ''' </summary>
    ''' <param name="sNombreAnverso"> El path del archivo anverso</param>
    ''' <returns>El path del archivo del  reverso </returns>
    ''' 
    Public Function DeducirNombreReverso(sNombreAnverso As String) As String

        ' Partir del path de una imagen ANVERSO, construye el nombre del reverso y devuelve
        ' el completo con path.
        '
        ' Hay que contemplar varias casuísticas. Primero la del producto específico, consistente
        ' que, por ejemplo, si el anverso se llama 90203882.ANV, el Reverso será 90203882.rev.
        '
        ' Para esta primera casuistica, en la función se comprueba primero si el Path del anverso tiene la extensión
        ' .ANV. En este caso, nos da igual cual  sea el fichero reverso asociado (90203882.rev) nos creamos este path
        ' y comprobamos que exista. En caso de que el fichero .rev exista, retornamos su path, en caso contrario retornamos cadena vacía.
        '
        ' En el segundo planteamiento, que el anverso puede ser cualquier fichero de imagen (no terminador en ANV), 
        ' se consdidera que podemos hacer nombres con terminación en ANV y en REV y se busca una imagen cuyo nombre
        ' se diferencie solamente en sufijo final para que sea pareja del anverso que se propone. Si se encuentra,
        ' retornamos su path, sino retornam cadena vacía

        Dim sNombre As String = sNombreAnverso
        Dim sPathReverso As String = "" 'de momento sin nada

        ' sNombre has no extension. So the test below only matches a lower-case ".anv" before the
        ' real extension, as in "x.anv.jpg".
        sNombre = IO.Path.GetFileNameWithoutExtension(sNombreAnverso)
        Dim directorio As String = IO.Path.GetDirectoryName(sNombreAnverso)
        If IO.Path.GetExtension(sNombre) = ".anv" Then
            'PRIMER PLANTEAMIENTO: Nomenclatura del producto
            'Cambiamos el texto final a '.rev'
            sNombre = sNombreAnverso.Replace(".anv", ".rev")
            sPathReverso = sNombre
            If IO.File.Exists(sPathReverso) Then
                Return sPathReverso 'Todos los casos que el reverso exista
            Else
                Return ""
            End If
        Else
            'SEGUNDO PLANTEAMIENTO: Anverso (cualquier fichero), rev con cod1O
            'Busco todos los candidatos de la carpeta, así como los dos adyacentes al que entra
            Dim ficheros() As IO.FileInfo
            Dim direc As New IO.DirectoryInfo(directorio)
            ' The pattern is the name minus its last 6 characters, or minus 1 if shorter than 6.
            ' "ABCD123456" gives "ABCD*.jpg". An empty name throws here.
            If sNombre.Length < 6 Then
                ficheros = direc.GetFiles(sNombre.Substring(0, sNombre.Length - 1) & "*.jpg")
            Else
                ficheros = direc.GetFiles(sNombre.Substring(0, sNombre.Length - 6) & "*.jpg")
            End If

            ' The reverse is taken to be the file listed right after the front in GetFiles order.
            ' When there are exactly two matches, the other file is taken.
            For cont = 0 To ficheros.GetUpperBound(0)
                If ficheros(cont).FullName = sNombreAnverso Then
                    If cont < ficheros.GetUpperBound(0) Then
                        sPathReverso = ficheros(cont + 1).FullName
                        Exit For
                    End If
                ElseIf ficheros.Length = 2 Then
                    If ficheros(cont).FullName <> sNombreAnverso Then
                        sPathReverso = ficheros(cont).FullName
                        Exit For
                    End If
                End If
            Next


            If sPathReverso <> "" AndAlso sPathReverso IsNot Nothing AndAlso IO.File.Exists(sPathReverso) Then
                Return sPathReverso
            End If

            'Si no sale de esta manera, se prueba la versión que propuse en un pricipio  ...
            Dim sUltimoNumero As String
            ' Increments the last character of the name: "ABC7" gives "ABC8" and "ABC9" gives
            ' "ABC10". A non-digit counts as 0, so "ABCx" gives "ABC1". The extension is taken
            ' from the full path.
            sUltimoNumero = Right(sNombre, 1)
            sUltimoNumero = Str(Val(sUltimoNumero) + 1).Trim
            If sUltimoNumero.Length > 9 Then
                sNombre = sNombre.Substring(0, sNombre.Length - 2) & sUltimoNumero & IO.Path.GetExtension(sNombreAnverso)
            Else
                sNombre = sNombre.Substring(0, sNombre.Length - 1) & sUltimoNumero & IO.Path.GetExtension(sNombreAnverso)
            End If
            sNombre = IO.Path.GetDirectoryName(sNombreAnverso) & "\" & sNombre
            If sNombre <> "" AndAlso sNombre IsNot Nothing AndAlso IO.File.Exists(sNombre) Then
                sPathReverso = sNombre
                Return sPathReverso
            End If

            'Último plan: partir del codigo de la imagen actual y aumentar el contador en 1, por si fuera mayor que el 
            'de enfrente... Es irrelevante que haya quedado bis pas
            sNombre = IO.Path.GetFileNameWithoutExtension(sNombreAnverso)
            ' Names shorter than 4 characters are used whole. "0041xyz" becomes "0042", and it is only
            ' used when exactly one "0042*.jpg" exists.
            Dim sFichAnt As String = Left(sNombre, 4) 'ya que estoy eliminando, saco los 4 primeros numeros
            sFichAnt = RellenaCerosIzda(Str(Val(sFichAnt) + 1).Trim, 4)
            ficheros = direc.GetFiles(sFichAnt & "*.jpg")
            If ficheros IsNot Nothing AndAlso ficheros.Length > 0 AndAlso ficheros.Length = 1 Then
                sPathReverso = ficheros(0).FullName
                Return sPathReverso
            End If

            ' Last resort: the same next-file rule applied to every jpg in the folder.
            ficheros = direc.GetFiles("*.jpg")

            For cont = 0 To ficheros.GetUpperBound(0)
                If ficheros(cont).FullName = sNombreAnverso Then
                    If cont < ficheros.GetUpperBound(0) Then
                        sPathReverso = ficheros(cont + 1).FullName
                        Exit For
                    End If
                ElseIf ficheros.Length = 2 Then
                    If ficheros(cont).FullName <> sNombreAnverso Then
                        sPathReverso = ficheros(cont).FullName
                        Exit For
                    End If
                End If
            Next
            If sPathReverso IsNot Nothing AndAlso sPathReverso <> "" Then
                If IO.File.Exists(sPathReverso) Then
                    Return sPathReverso
                End If
            End If
            ' Empty when no candidate was found.
            Return sPathReverso
        End If
    End Function

    ''' <summary>
    ''' Pads vcad with zeros on the left up to plimite characters. ("7", 4) gives "0007", and
    ''' ("12345", 4) is returned unchanged.
    ''' </summary>
    Public Function RellenaCerosIzda(vcad As String, plimite As Integer) As String
        'Se le pasa un string que expresa un numero y un longitud. La funcion completa
        'dicho numero en la cadena de longitud con tantos ceros como sea necesario
        'En caso de error se devuelve cadena vacia
        On Error GoTo L1
        Dim cont As Integer

        RellenaCerosIzda = ""

        If Len(vcad) >= plimite Then
            RellenaCerosIzda = vcad
            Exit Function
        End If

        Dim vLocal As String = vcad
        For cont = 1 To plimite - Len(vcad)
            vLocal = "0" & vLocal
        Next
        RellenaCerosIzda = vLocal

L0:
        On Error GoTo 0
        Exit Function
' Any error resumes at L0 and returns the value set so far, which is "" if it failed before the
' padding finished.
L1:
        Resume L0
        Resume

    End Function


End Module

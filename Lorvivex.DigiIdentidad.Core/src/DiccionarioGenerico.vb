''' <summary>
''' Esta clase es el buen generico de todo diccionario
''' </summary>
''' <remarks></remarks>
<Serializable()>
<Runtime.InteropServices.Guid("32C13A2A-8FD8-42DA-8254-D56B49B59EE1")>
Public Class DiccionarioGenerico
    Implements IDiccionarioGenerico
    Public Property DicTerminos As New HashtableXMLSerializable Implements IDiccionarioGenerico.DicTerminos
    Public Property Sensibilidad As Integer = 0 Implements IDiccionarioGenerico.Sensibilidad

    Private Property _MiRutaDeCarga As String = String.Empty

    Private Property _Serializer As New Utilidades.Serializer
    Private Property _EstoyCargado As Boolean = False
    Private Property _TempVar As Object = String.Empty

    ''' <summary>
    ''' Actua como un constructor por defecto, para que haga falta un XMLSerializar en el futuro
    ''' </summary>
    ''' <remarks>NO USAR</remarks>
    <Obsolete("No llames a este constructor a mano.")>
    Public Sub New()
        'Eso significa que debo tener un constructor por defecto porque XMLDeSeriaizar hace su propio INSTANCIAR del objeto
    End Sub

    ''' <summary>
    ''' Constructor por ruta de carga
    ''' </summary>
    ''' <param name="RutaDeCarga">La ruta</param>
    Public Sub New(ByVal RutaDeCarga As String)
        ' Only checks that the file exists; its contents are read on first access.
        If IO.File.Exists(RutaDeCarga) = True Then
            _MiRutaDeCarga = RutaDeCarga
        Else
            Throw New IO.FileNotFoundException("No se ha encontrado el archivo " & RutaDeCarga)
        End If
    End Sub

    ''' <summary>
    ''' El número de letras que NO tienen que coincidir a la hora de corregir
    ''' </summary>
    ''' <param name="Sens">El número</param>
    ''' <remarks> Debe ser positiva y natural, ojo! Un cero es sensibilidad igual a cero, no existente</remarks>
    Public Overridable Sub EstablecerSensibilidad(ByVal Sens As Integer) Implements IDiccionarioGenerico.EstablecerSensibilidad
        ' No range check. Zero or a negative value leaves the matching methods unfiltered,
        ' since they filter only when Sensibilidad is above zero.
        Sensibilidad = Sens
    End Sub

    Public Overridable Sub Guardar() Implements IDiccionarioGenerico.Guardar
        ' Unlike the other members, this does not load on demand, so saving before any access
        ' throws.
        If (Not _EstoyCargado) Then
            Throw New InvalidOperationException("No hay ningún diccionario cargado")
        End If
        _Serializer.XMLSerialize(Of DiccionarioGenerico)(_MiRutaDeCarga, Me)
    End Sub

    Public Overridable Sub EliminarClave(ByVal Clave As String) Implements IDiccionarioGenerico.EliminarClave
        If (Not _EstoyCargado) Then
            AutoLoad()
        End If
        ' Removing a key that does not exist does nothing.
        If ExisteClave(Clave) = True Then
            DicTerminos.Remove(Clave)
        End If
    End Sub

    Public Overridable Sub CrearNuevaClave(ByVal Clave As String) Implements IDiccionarioGenerico.CrearNuevaClave
        If (Not _EstoyCargado) Then
            AutoLoad()
        End If
        If ExisteClave(Clave) = True Then
            ' Duplicate keys are rejected rather than merged, so existing misspellings are
            ' never overwritten.
            Throw New ArgumentException("Esa clave ya existe")
        Else
            DicTerminos.Add(Clave, New List(Of String))
            ' A key with spaces gets its joined form as a misspelling, e.g. "buenos aires"
            ' adds "buenosaires". This must run after the Add above, because
            ' AnadirNuevaCorreccion reads this key's list.
            If Clave.Contains(" ") Then
                AnadirNuevaCorreccion(Clave, Clave.Replace(" ", String.Empty))
            End If
        End If
    End Sub

    Public Overridable Sub AnadirNuevaCorreccion(ByVal Correcta As String, ByVal Erronea As String) Implements IDiccionarioGenerico.AnadirNuevaCorreccion
        If (Not _EstoyCargado) Then
            AutoLoad()
        End If
        ' Misspellings are stored without spaces. ObtenerCorreccion and ExisteCorreccion strip
        ' spaces from their input too, so both sides compare equal.
        Erronea = Erronea.Replace(" ", String.Empty)
        With DirectCast(DicTerminos(Correcta), List(Of String))
            ' A misspelling already listed is not added twice.
            If .Contains(Erronea) = False Then
                .Add(Erronea)
            End If
        End With
    End Sub

    Public Overridable Sub EliminarCorreccion(ByVal Key As String, ByVal Correcccion As String) Implements IDiccionarioGenerico.EliminarCorreccion
        If (Not _EstoyCargado) Then
            AutoLoad()
        End If
        With DirectCast(DicTerminos(Key), List(Of String))
            If .Contains(Correcccion) = False Then Correcccion = Correcccion.Replace(" ", String.Empty)
            If .Contains(Correcccion) = True Then
                .Remove(Correcccion)
            End If
        End With
    End Sub

    Public Overridable Function ObtenerListaDeClaves() As ICollection(Of String) Implements IDiccionarioGenerico.ObtenerListaDeClaves
        If (Not _EstoyCargado) Then
            AutoLoad()
        End If
        ' Builds a new sorted copy on each call, so the dictionary itself is never reordered.
        ' This order decides ties in every matching method.
        Dim FixTipo = DicTerminos.Keys.OfType(Of String).ToList
        FixTipo.Sort()
        Return FixTipo
    End Function

    Public Overridable Function ObtenerArrayDeClaves() As String() Implements IDiccionarioGenerico.ObtenerArrayDeClaves
        Return Me.ObtenerListaDeClaves.ToArray()
    End Function

    Public Overridable Function ExisteCorreccion(ByVal Clave As String, ByVal Correccion As String) As Boolean Implements IDiccionarioGenerico.ExisteCorreccion
        Correccion = Correccion.Replace(" ", String.Empty)
        If (Not _EstoyCargado) Then
            AutoLoad()
        End If
        If ExisteClave(Clave) = False Then
            ' Throws for an unknown key, whereas ObtenerListaDeCorrecciones returns Nothing.
            Throw New ArgumentException("La clave no existe")
        End If
        Return ObtenerListaDeCorrecciones(Clave).Contains(Correccion)
    End Function

    Public Overridable Function ObtenerListaDeCorrecciones(ByVal Clave As String) As List(Of String) Implements IDiccionarioGenerico.ObtenerListaDeCorrecciones
        If (Not _EstoyCargado) Then
            AutoLoad()
        End If
        If ExisteClave(Clave) = False Then
            Return Nothing
        Else
            ' Returns the stored list itself, so changes the caller makes to it change the
            ' dictionary.
            Return DirectCast(DicTerminos(Clave), List(Of String))
        End If
    End Function

    Public Overridable Function ObtenerArrayDeCorrecciones(ByVal Clave As String) As String() Implements IDiccionarioGenerico.ObtenerArrayDeCorrecciones
        ' For an unknown key the inner call returns Nothing, so this throws instead of
        ' returning an empty array.
        Return Me.ObtenerListaDeCorrecciones(Clave).ToArray
    End Function

    Public Overridable Function ExisteClave(ByVal Clave As String) As Boolean Implements IDiccionarioGenerico.ExisteClave
        If (Not _EstoyCargado) Then
            AutoLoad()
        End If
        Return DicTerminos.ContainsKey(Clave)
    End Function

    Public Overridable Sub ForzarCarga() Implements IDiccionarioGenerico.ForzarCarga
        AutoLoad()
    End Sub

    Public Overridable Function ObtenerCorreccion(ByVal Palabra As String) As String Implements IDiccionarioGenerico.ObtenerCorreccion
        ' Stored misspellings never contain spaces, so the word is normalized the same way
        ' before comparing.
        Palabra = Palabra.Replace(" ", String.Empty)
        If (Not _EstoyCargado) Then
            AutoLoad()
        End If
        'Obtenemos las claves, ordenaditas
        Dim FixClaves = ObtenerListaDeClaves()
        'Tenemos que ordenar por la coincidencia!
        Dim TempResult = New SortedDictionary(Of Integer, List(Of String))(New ComparadorDescendente(Of Integer))
        'Añadir las posibles veces que puede ser en tempresult
        For n = 1 To Palabra.Length
            ' One bucket for each possible count. The count never exceeds the shorter length,
            ' so every nonzero count has a bucket. An empty word creates no buckets.
            TempResult.Add(n, New List(Of String))
        Next
        'Miramos las claves que coinciden!
        For Each key In FixClaves
            Dim Coincidencias = ContarLetrasCoincidentes(Palabra, key)
            ' Equal count and equal lengths mean the strings are identical. The word is
            ' already a key, so it is returned even if it has no misspellings.
            If Coincidencias = Palabra.Length AndAlso Coincidencias = key.Length Then
                'Si tiene un match total, tenemos que ir a devolverlo
                Return key
            End If
            ' Keys with no matching letter are never candidates.
            If Coincidencias > 0 Then
                'Si coinciden las letras en una, añadimos esa clave en esa posición
                TempResult(Coincidencias).Add(key)
            End If
        Next
        'Si tiene sensibilidad, buscamos en un nivel mas alto
        If Sensibilidad > 0 Then
            ' The comparer must be passed again, or the rebuilt dictionary would iterate in
            ' ascending order and weaker matches would be tried first. Only buckets with at
            ' least Sensibilidad matching letters are kept.
            TempResult = New SortedDictionary(Of Integer, List(Of String))(TempResult.Where(Function(f) f.Key >= Sensibilidad).ToDictionary(Function(f) f.Key, Function(f) f.Value), New ComparadorDescendente(Of Integer))
        End If
        'Con esto tenemos TempResults en clave, así que vamos a bajarnos por el array para buscar palabric claves en el
        For Each n In TempResult
            For Each Clave In n.Value
                If DirectCast(DicTerminos(Clave), List(Of String)).Contains(Palabra) = True Then
                    Return Clave
                End If
            Next
        Next
        'Hemos llegado hasta aquí, nohay opción posible, devolvemos nada!
        Return String.Empty
    End Function
    ''' <summary>
    ''' Muestra una lista de claves ordenada según tienen las mismas letras al final
    ''' </summary>
    ''' <param name="Palabra">La palabra</param>
    ''' <returns>Una lista</returns>
    Public Function ObtenerListaClavesProbables(ByVal Palabra As String) As List(Of String) Implements IDiccionarioGenerico.ObtenerListaClavesProbables
        If (Not _EstoyCargado) Then
            AutoLoad()
        End If
        'Obtenemos las claves, ordenaditas
        Dim FixClaves = ObtenerListaDeClaves()
        'Tenemos que ordenar por la coincidencia!
        Dim TempResult = New SortedDictionary(Of Integer, List(Of String))(New ComparadorDescendente(Of Integer))
        'Añadir las posibles veces que puede ser en tempresult
        For n = 1 To Palabra.Length
            TempResult.Add(n, New List(Of String))
        Next
        'Miramos las claves que coinciden!
        For Each key In FixClaves
            Dim Coincidencias = ContarLetrasCoincidentes(Palabra, key)
            If Coincidencias = Palabra.Length AndAlso Coincidencias = key.Length Then
                'Si tiene un match total, tenemos que ir a devolverlo
                Return New List(Of String)({key})
            End If
            If Coincidencias > 0 Then
                'Si coinciden las letras en una, añadimos esa clave en esa posición
                TempResult(Coincidencias).Add(key)
            End If
        Next
        'Si tiene sensibilidad, buscamos en un nivel mas alto
        If Sensibilidad > 0 Then
            ' Unlike ObtenerCorreccion, this keeps only buckets with strictly more than
            ' Sensibilidad letters. With Sensibilidad 2, a key matching 2 letters is dropped
            ' here but kept there.
            TempResult = New SortedDictionary(Of Integer, List(Of String))(TempResult.Where(Function(f) f.Key > Sensibilidad).ToDictionary(Function(f) f.Key, Function(f) f.Value), New ComparadorDescendente(Of Integer))
        End If
        'Con esto tenemos TempResults en clave, así que vamos a bajarnos por el array para buscar palabric claves en el
        For Each n In TempResult
            For Each Clave In n.Value
                If DirectCast(DicTerminos(Clave), List(Of String)).Contains(Palabra) = True Then
                    Return New List(Of String)({Clave})
                End If
            Next
        Next
        'Miramos el primer campo, las que más coincidan
        If TempResult.Count > 0 Then
            ' Fallback when no key lists the word. Only the top remaining bucket is used,
            ' trimmed to keys whose length is within 3 of the word; a 6-letter word keeps keys
            ' of 3 to 9 letters.
            Return New List(Of String)(TempResult.First.Value.Where(Function(f) Math.Abs(f.Length - Palabra.Length) < 4))

        Else
            Return New List(Of String)
        End If
    End Function
    Public Function ObtenerArrayClavesProbables(ByVal Palabra As String) As String() Implements IDiccionarioGenerico.ObtenerArrayClavesProbables
        Return Me.ObtenerListaClavesProbables(Palabra).ToArray
    End Function

    Public Overridable Function ObtenerClaveMasCercana(ByVal Palabra As String) As String Implements IDiccionarioGenerico.ObtenerClaveMasCercana
        ' Returns Nothing when no key is probable, unlike ObtenerCorreccion, which returns an
        ' empty string.
        Return ObtenerListaClavesProbables(Palabra).FirstOrDefault
    End Function

    Public Overridable Function CorreccionesProbablesConMismoPrincipio(ByVal Palabra As String) As List(Of String) Implements IDiccionarioGenerico.CorreccionesProbablesConMismoPrincipio
        'Metodo nuevo: procesa una palabra entera buscando por el principio de esta
        Dim FixClaves = ObtenerListaDeClaves()
        ' Tries the longest prefix first, dropping one letter per step, and returns every key
        ' sharing the longest prefix that matches. E.g. "casx" tries "casx", then "cas", which
        ' can match "casa" and "caso". An empty word gives an empty list.
        For n = Palabra.Length To 1 Step -1
            Dim fixpal = Palabra.Substring(0, n)
            Dim lista = FixClaves.Where(Function(f) f.StartsWith(fixpal)).ToList
            If lista.Count > 0 Then
                Return lista
            End If
        Next
        Return New List(Of String)

    End Function

    Public Overridable Function ArrayCorreccionesProbablesConMismoPrincipio(ByVal Palabra As String) As String() Implements IDiccionarioGenerico.ArrayCorreccionesProbablesConMismoPrincipio
        Return Me.CorreccionesProbablesConMismoPrincipio(Palabra).ToArray
    End Function


    Public Overridable Function PrimeraCorreccionProbableConMismoPrincipio(ByVal Palabra As String) As String Implements IDiccionarioGenerico.PrimeraCorreccionProbableConMismoPrincipio
        Return CorreccionesProbablesConMismoPrincipio(Palabra).FirstOrDefault
    End Function


    Public Overridable Function CorreccionesProbablesConMismoFinal(ByVal Palabra As String) As List(Of String) Implements IDiccionarioGenerico.CorreccionesProbablesConMismoFinal
        'Metodo nuevo: procesa una palabra entera buscando por el final de esta
        Dim FixClaves = ObtenerListaDeClaves()
        For n = Palabra.Length To 1 Step -1
            ' Same search on suffixes: "xosa" tries "xosa", then "osa", then "sa" and "a".
            Dim fixpal = Palabra.Substring(Palabra.Length - n)
            Dim lista = FixClaves.Where(Function(f) f.EndsWith(fixpal)).ToList
            If lista.Count > 0 Then
                Return lista
            End If
        Next
        Return New List(Of String)

    End Function

    Public Overridable Function ArrayCorreccionesProbablesConMismoFinal(Palabra As String) As String() Implements IDiccionarioGenerico.ArrayCorreccionesProbablesConMismoFinal
        Return Me.CorreccionesProbablesConMismoFinal(Palabra).ToArray
    End Function

    Public Overridable Function PrimeraCorreccionProbableConMismoFinal(Palabra As String) As String Implements IDiccionarioGenerico.PrimeraCorreccionProbableConMismoFinal
        Return CorreccionesProbablesConMismoFinal(Palabra).FirstOrDefault
    End Function


    Public Overridable Sub GuardarComo(ByVal Path As String) Implements IDiccionarioGenerico.GuardarComo
        If String.IsNullOrWhiteSpace(Path) = True Then
            Throw New NoNullAllowedException("Debe suministrar una ruta para guardar")
        End If
        If (Not _EstoyCargado) Then
            AutoLoad()
        End If
        _Serializer.XMLSerialize(Of DiccionarioGenerico)(Path, Me)
    End Sub


    ''' <summary>
    ''' Una clase para ordenar de forma descendente
    ''' </summary>
    ''' <typeparam name="T">El tipo a ordenar</typeparam>
    ''' <remarks></remarks>
    Protected Class ComparadorDescendente(Of T As IComparable(Of T))
        Implements IComparer(Of T)
        Public Function Compare(ByVal x As T, ByVal y As T) As Integer Implements IComparer(Of T).Compare
            ' Arguments are swapped so the SortedDictionary yields the highest count first.
            Return y.CompareTo(x)
        End Function
    End Class

    ''' <summary>
    ''' Método para contar in vectores de letras coincidentes. 
    ''' </summary>
    ''' <param name="Palabra">El buscador</param>
    ''' <param name="key">El buscado</param>
    ''' <returns>El número de coincidencias al principio o al final, nos quedamos con el mas grande que esto se ha hecho muy sopas.
    ''' Cuidado, se priorizan las coincidencias con el principio de la palabra.</returns>
    Protected Function ContarLetrasCoincidentes(ByVal Palabra As String, ByVal key As String) As Integer
        ' Counts equal characters at equal positions, not only an unbroken run. It first lines
        ' both strings up at the start, over the shorter length; e.g. "cosa" against "casa"
        ' gives 3 (c, s, a). The end alignment is tried only when the start gives 0, so the
        ' result is between 0 and the shorter length.
        Dim atamano = 0
        Dim BuscadorAlto = 0
        Dim coincidenciasInicio = 0
        Dim coincidenciasFinal = 0
        'Obtenemos el que es mas alto y grande!
        Dim buscador, buscado As String
        If Palabra.Length < key.Length Then
            'Tenemos que invertir el orden de forma y meter la palabra en el buscador
            atamano = Palabra.Length
            BuscadorAlto = key.Length
            buscador = Palabra
            buscado = key
        Else
            'La palabra es de mayor o igual longitud al punto, vamos al lio 
            atamano = key.Length
            BuscadorAlto = Palabra.Length
            buscador = key
            buscado = Palabra
        End If
        'Buscamos al principio de la palabra
        For n = 0 To atamano - 1
            If buscador(n) = buscado(n) Then
                coincidenciasInicio += 1
            End If
        Next
        'Si no hay iguales al principio, buscamos al final
        If coincidenciasInicio = 0 Then
            ' Offset that lines up the ends of both strings; e.g. "abc" against "xxbc" gives
            ' offset 1 and matches b and c, so 2.
            Dim desplazamiento As Integer = BuscadorAlto - atamano
            For n = (atamano - 1) To 0 Step -1
                If buscado(n + desplazamiento) = buscador(n) Then
                    coincidenciasFinal += 1
                End If
            Next
        End If
        Return IIf(coincidenciasInicio > coincidenciasFinal, coincidenciasInicio, coincidenciasFinal)
    End Function

    Private Sub AutoLoad()
        If (IO.File.Exists(_MiRutaDeCarga) = True) Then
            Try
                Dim TempObj = _Serializer.XMLDeSerialize(Of DiccionarioGenerico)(_MiRutaDeCarga)
                ' Only these two values are taken from the file, and they replace what is in
                ' memory. Calling ForzarCarga therefore discards unsaved edits.
                DicTerminos = TempObj.DicTerminos
                Sensibilidad = TempObj.Sensibilidad
                ' Set only after a successful read. A failed load leaves the instance
                ' unloaded, and the next access tries again.
                _EstoyCargado = True
            Catch ex2 As InvalidOperationException
                Throw New CargaDiccionarioException(String.Concat("Diccionarios: Ocurrió un problema al leer el fichero.",
                                                                  "Puede que no tenga el formato correcto o que no tenga permisos en la carpeta",
                                                                  Environment.NewLine) &
                                                    ("Ruta de carga->" & _MiRutaDeCarga), ex2,
                                                    _MiRutaDeCarga)
            Catch ex As Exception
                Throw New IO.FileFormatException(String.Concat("Diccionarios: Ocurrió un problema al leer el fichero.",
                                                               "Puede que no tenga el formato correcto o que no tenga permisos en la carpeta",
                                                               Environment.NewLine) &
                                                 ("Ruta de carga->" & _MiRutaDeCarga), ex)
            End Try

        Else
            Throw New IO.FileNotFoundException("No se ha encontrado el archivo " & _MiRutaDeCarga)
        End If

    End Sub
End Class

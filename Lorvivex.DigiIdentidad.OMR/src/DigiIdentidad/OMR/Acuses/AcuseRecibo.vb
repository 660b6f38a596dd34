Imports System
Imports System.Drawing
Imports System.Linq
Imports System.Xml.Serialization
Imports System.Collections.Generic
Imports System.Windows.Media.Imaging
Imports GdPicture

Imports System.Text.RegularExpressions


Imports Lorvivex.PelviTix.OMR.DebugDotNet

Namespace DigiIdentidad.OMR.Acuses

    ''' <summary>
    ''' Holds one receipt's template and OMR result. The grid's left cells are the first visit and
    ''' the right cells the second visit; loose boxes sit outside the grid. ValidarAcuseRecibo
    ''' either sets Casillas.Resultado or leaves the reason in LastErrorMessage.
    ''' </summary>
    <Serializable(), XmlInclude(GetType(AcuseReciboValteria8x8)), XmlInclude(GetType(AcuseReciboValteria7x9))> Public Class AcuseRecibo

        Public Property Id As String
        Public Property Name As String

        ''' <summary>
        ''' Número de errosiones previas que necesito para eliminar ruido del acuse
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property NumeroErosionesPrevias As Int32 = 0

        ''' <summary>
        ''' Necesito erosionamiento adicional para eliminar el fondo de seguridad
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property RequiereRealzadoAdicional As Boolean = False

        ''' <summary>
        ''' Fecha del resultado de la notificación
        ''' </summary>
        ''' <returns></returns>
        Public Property FechaResultado As Date? = Nothing

        ''' <summary>
        ''' Fecha en la que se escaneó el acuse
        ''' </summary>
        ''' <returns></returns>
        Public Property FechaEscaneo As Date? = Nothing

        Public Property Notificador As String = String.Empty

        Public Property Contador As String = String.Empty

        Public Property OmrOk As Boolean = False

        ''' <summary>
        ''' Stays at this value when ValidarAcuseRecibo runs with OmrOk False.
        ''' </summary>
        Public Property LastErrorMessage As String = "OMR no realizado"

        Public Property Sede As String = String.Empty

        Private _Casillas As New ModeloCasillas()

        ''' <summary>
        ''' Cuadrícula con las casillas
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property Casillas As ModeloCasillas
            Get
                Return _Casillas
            End Get
            Set(value As ModeloCasillas)
                _Casillas = value
            End Set
        End Property

        Private _CodigoBarras As New ModeloCodigoBarras()


        ''' <summary>
        ''' DNI, CIF, NIE, Número Identificador, NIT u otro identificador utilizado como referencia del resultado
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property CodigoBarras As ModeloCodigoBarras
            Get
                Return _CodigoBarras
            End Get
            Set(value As ModeloCodigoBarras)
                _CodigoBarras = value
            End Set
        End Property

        Public Overrides Function ToString() As String
            Return Name
        End Function

        ''' <summary>
        ''' Not written to XML, so a deserialized model has no image until one is assigned. Holds
        ''' the model's logo as a WPF BitmapImage, or Nothing where WPF is missing (Mono).
        ''' </summary>
        <XmlIgnore()> Public Property Image As Object

        Protected _columnaIzquierda As List(Of Casilla)

        <XmlIgnore()> Public ReadOnly Property ColumnaIzquierda As List(Of Casilla)
            Get
                If _columnaIzquierda Is Nothing Then
                    ' Computed on first read and cached. Replacing Casillas afterwards does not
                    ' refresh it, but mark changes on the same Casilla objects are seen. Every row
                    ' needs a CasillaIzqda, because a Nothing cell throws here. EntregadoEnLista
                    ' and NoEntregadoEnLista are not in this column, so they count neither for
                    ' exclusivity nor for the grid outcome.
                    _columnaIzquierda = Casillas.Filas.Select(Function(f) f.CasillaIzqda).Where(Function(f) f.TipoCasilla = CasillaTypeEnum.EntregadoDomicilio OrElse f.TipoCasilla = CasillaTypeEnum.DireccionIncorrecta OrElse f.TipoCasilla = CasillaTypeEnum.AusenteReparto1 OrElse f.TipoCasilla = CasillaTypeEnum.Desconocido OrElse f.TipoCasilla = CasillaTypeEnum.Fallecido OrElse f.TipoCasilla = CasillaTypeEnum.Rehusado OrElse f.TipoCasilla = CasillaTypeEnum.NoSeHaceCargo1).ToList()
                End If
                Return _columnaIzquierda
            End Get
        End Property

        Protected _columnaDerecha As List(Of Casilla)

        <XmlIgnore()> Public ReadOnly Property ColumnaDerecha As List(Of Casilla)
            Get
                If _columnaDerecha Is Nothing Then
                    ' Same as the left column, but with the second-visit types AusenteReparto2 and
                    ' NoSeHaceCargo2 in place of the first-visit ones.
                    _columnaDerecha = Casillas.Filas.Select(Function(f) f.CasillaDcha).Where(Function(f) f.TipoCasilla = CasillaTypeEnum.EntregadoDomicilio OrElse f.TipoCasilla = CasillaTypeEnum.DireccionIncorrecta OrElse f.TipoCasilla = CasillaTypeEnum.AusenteReparto2 OrElse f.TipoCasilla = CasillaTypeEnum.Desconocido OrElse f.TipoCasilla = CasillaTypeEnum.Fallecido OrElse f.TipoCasilla = CasillaTypeEnum.Rehusado OrElse f.TipoCasilla = CasillaTypeEnum.NoSeHaceCargo2).ToList()
                End If
                Return _columnaDerecha
            End Get
        End Property

        Public ReadOnly Property TipoCasillaMarcadaIzquierda As CasillaTypeEnum
            Get
                ' Returns the first marked box; it is unique only because
                ' ValidarCasillasExcluyentes has passed. No mark, or only doubtful marks, gives
                ' No_definida.
                Dim casillaMarcada = Me.ColumnaIzquierda.Where(Function(f) f.EstadoMarca = EstadoMarcaEnum.Marcada).FirstOrDefault()
                If casillaMarcada IsNot Nothing Then
                    Return casillaMarcada.TipoCasilla
                Else
                    Return CasillaTypeEnum.No_definida
                End If
            End Get
        End Property

        Public ReadOnly Property TipoCasillaMarcadaDerecha As CasillaTypeEnum
            Get
                Dim casillaMarcada = Me.ColumnaDerecha.Where(Function(f) f.EstadoMarca = EstadoMarcaEnum.Marcada).FirstOrDefault()
                If casillaMarcada IsNot Nothing Then
                    Return casillaMarcada.TipoCasilla
                Else
                    Return CasillaTypeEnum.No_definida
                End If
            End Get
        End Property

        ''' <summary>
        ''' Devuelve la instancia de la casilla EntregadoDomicilio de la 1ª columna
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property EntregadoDomicilio1 As Casilla
            Get
                ' FirstOrDefault gives Nothing when the model has no such box in that column; the
                ' same holds for the accessors below.
                Return Me.Casillas.Filas.Select(Function(f) f.CasillaIzqda) _
                                   .FirstOrDefault(Function(f) f.TipoCasilla = CasillaTypeEnum.EntregadoDomicilio)
            End Get
        End Property

        ''' <summary>
        ''' Devuelve la instancia de la casilla EntregadoDomicilio de la 2ª columna
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property EntregadoDomicilio2 As Casilla
            Get
                Return Me.Casillas.Filas.Select(Function(f) f.CasillaDcha) _
                                   .FirstOrDefault(Function(f) f.TipoCasilla = CasillaTypeEnum.EntregadoDomicilio)
            End Get
        End Property

        ''' <summary>
        ''' Devuelve la instancia de la casilla DireccionIncorrecta de la 1ª columna
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property DireccionIncorrecta1 As Casilla
            Get
                Return Me.Casillas.Filas.Select(Function(f) f.CasillaIzqda) _
                                   .FirstOrDefault(Function(f) f.TipoCasilla = CasillaTypeEnum.DireccionIncorrecta)
            End Get
        End Property

        ''' <summary>
        ''' Devuelve la instancia de la casilla DireccionIncorrecta de la 2ª columna
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property DireccionIncorrecta2 As Casilla
            Get
                Return Me.Casillas.Filas.Select(Function(f) f.CasillaDcha) _
                                   .FirstOrDefault(Function(f) f.TipoCasilla = CasillaTypeEnum.DireccionIncorrecta)
            End Get
        End Property

        ''' <summary>
        ''' Devuelve la instancia de la casilla AusenteReparto1 de la 1ª columna
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property Ausente1 As Casilla
            Get
                Return Me.Casillas.Filas.Select(Function(f) f.CasillaIzqda) _
                                   .FirstOrDefault(Function(f) f.TipoCasilla = CasillaTypeEnum.AusenteReparto1)
            End Get
        End Property

        ''' <summary>
        ''' Devuelve la instancia de la casilla AusenteReparto2 de la 2ª columna
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property Ausente2 As Casilla
            Get
                Return Me.Casillas.Filas.Select(Function(f) f.CasillaDcha) _
                                   .FirstOrDefault(Function(f) f.TipoCasilla = CasillaTypeEnum.AusenteReparto2)
            End Get
        End Property

        ''' <summary>
        ''' Devuelve la instancia de la casilla Desconocido 1 de la columna de la izquierda
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property Desconocido1 As Casilla
            Get
                Return Me.Casillas.Filas.Select(Function(f) f.CasillaIzqda) _
                                   .FirstOrDefault(Function(f) f.TipoCasilla = CasillaTypeEnum.Desconocido)
            End Get
        End Property

        ''' <summary>
        ''' Devuelve la instancia de la casilla Desconocido 2 de la columna de la derecha
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property Desconocido2 As Casilla
            Get
                Return Me.Casillas.Filas.Select(Function(f) f.CasillaDcha) _
                                   .FirstOrDefault(Function(f) f.TipoCasilla = CasillaTypeEnum.Desconocido)
            End Get
        End Property

        ''' <summary>
        ''' Devuelve la instancia de la casilla Fallecido 1 de la columna de la izquierda
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property Fallecido1 As Casilla
            Get
                Return Me.Casillas.Filas.Select(Function(f) f.CasillaIzqda) _
                                   .FirstOrDefault(Function(f) f.TipoCasilla = CasillaTypeEnum.Fallecido)
            End Get
        End Property

        ''' <summary>
        ''' Devuelve la instancia de la casilla Fallecido 2 de la columna de la derecha
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property Fallecido2 As Casilla
            Get
                Return Me.Casillas.Filas.Select(Function(f) f.CasillaDcha) _
                                   .FirstOrDefault(Function(f) f.TipoCasilla = CasillaTypeEnum.Fallecido)
            End Get
        End Property
        ''' <summary>
        ''' Devuelve la instancia de la casilla Rehusado 1, columna de la izquierda
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property Rehusado1 As Casilla
            Get
                Return Me.Casillas.Filas.Select(Function(f) f.CasillaIzqda) _
                                   .FirstOrDefault(Function(f) f.TipoCasilla = CasillaTypeEnum.Rehusado)
            End Get
        End Property

        ''' <summary>
        ''' Devuelve la instancia de la casilla Rehusado 2, columna de la derecha
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property Rehusado2 As Casilla
            Get
                Return Me.Casillas.Filas.Select(Function(f) f.CasillaDcha) _
                                   .FirstOrDefault(Function(f) f.TipoCasilla = CasillaTypeEnum.Rehusado)
            End Get
        End Property
        ''' <summary>
        ''' Devuelve la instancia de la casilla NoSeHaceCargo 1, columna de la izquierda
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property NoSeHaceCargo1 As Casilla
            Get
                Return Me.Casillas.Filas.Select(Function(f) f.CasillaIzqda) _
                                   .FirstOrDefault(Function(f) f.TipoCasilla = CasillaTypeEnum.NoSeHaceCargo1)
            End Get
        End Property

        ''' <summary>
        ''' Devuelve la instancia de la casilla NoSeHaceCargo 2, columna de la derecha
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property NoSeHaceCargo2 As Casilla
            Get
                Return Me.Casillas.Filas.Select(Function(f) f.CasillaDcha) _
                                   .FirstOrDefault(Function(f) f.TipoCasilla = CasillaTypeEnum.NoSeHaceCargo2)
            End Get
        End Property

        ''' <summary>
        ''' Devuelve la instancia de la casilla EntregadoEnLista 1, columna de la izquierda
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property EntregadoLista1 As Casilla
            Get
                Return Me.Casillas.Filas.Select(Function(f) f.CasillaIzqda) _
                                   .FirstOrDefault(Function(f) f.TipoCasilla = CasillaTypeEnum.EntregadoEnLista)
            End Get
        End Property

        ''' <summary>
        ''' Devuelve la instancia de la casilla EntregadoEnLista 2, columna de la derecha
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property EntregadoLista2 As Casilla
            Get
                Return Me.Casillas.Filas.Select(Function(f) f.CasillaDcha) _
                                   .FirstOrDefault(Function(f) f.TipoCasilla = CasillaTypeEnum.EntregadoEnLista)
            End Get
        End Property
        ''' <summary>
        ''' Devuelve la instancia de la casilla NoEntregadoEnLista 1, columna de la izquierda
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property NoEntregadoLista1 As Casilla
            Get
                Return Me.Casillas.Filas.Select(Function(f) f.CasillaIzqda) _
                                   .FirstOrDefault(Function(f) f.TipoCasilla = CasillaTypeEnum.NoEntregadoEnLista)
            End Get
        End Property
        ''' <summary>
        ''' Devuelve la instancia de la casilla NoEntregadoEnLista 2, columna de la derecha
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property NoEntregadoLista2 As Casilla
            Get
                Return Me.Casillas.Filas.Select(Function(f) f.CasillaDcha) _
                                   .FirstOrDefault(Function(f) f.TipoCasilla = CasillaTypeEnum.NoEntregadoEnLista)
            End Get
        End Property

        ''' <summary>
        ''' Resetea las marcas pintadas
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub ResetearMarcas()
            ' Loose boxes are reset too. Resultado and LastErrorMessage are left as they are.
            For Each fila In Me.Casillas.Filas
                fila.CasillaIzqda.EstadoMarca = EstadoMarcaEnum.NoMarcada
                fila.CasillaDcha.EstadoMarca = EstadoMarcaEnum.NoMarcada
            Next
            For Each casillaSuelta In Me.Casillas.CasillasSueltas
                casillaSuelta.EstadoMarca = EstadoMarcaEnum.NoMarcada
            Next
        End Sub

        ''' <summary>
        ''' Comprueba la validez del acuse y si OK, determina el resultado de la notificación
        ''' </summary>
        ''' <remarks></remarks>
        Public Overridable Sub ValidarAcuseRecibo()

            ' The reset comes first so that a result left over from an earlier run cannot stop the
            ' loop after the first rule.
            Me.Casillas.Resultado = CasillaTypeEnum.No_definida

            ' When OmrOk is False nothing else changes, so LastErrorMessage keeps its previous
            ' value. On a new instance that value is "OMR no realizado".
            If Me.OmrOk Then

                ' Realiza el lanzamiento de todas las reglas sólo si el reconocimiento OMR ha terminado ok
                Dim reglas As New List(Of Func(Of Boolean))

                reglas.Add(AddressOf ValidarDatosAcuse)
                reglas.Add(AddressOf ValidarPresenciaCasillasDudosas)
                reglas.Add(AddressOf ValidarCasillasExcluyentes)
                reglas.Add(AddressOf ValidarCasillasEntregadoLista)
                ' Order matters. ValidarCasillasExcluyentes must run before
                ' ValidarCasillasEntregadoLista and ValidarCuadricula. Those two read the marked
                ' box with FirstOrDefault or SingleOrDefault, and SingleOrDefault throws
                ' InvalidOperationException when a column has two marked boxes.
                reglas.Add(AddressOf ValidarCuadricula)

                ' Tiene que salir false o Quit true de todas las reglas para que el motor determine el resultado
                ' ya que si encuentra un false, quiere decir que el acuse tiene algún problema que impide determinar el resultado
                For Each regla In reglas
                    ' A failing rule has already set LastErrorMessage, and it is left as is.
                    If Not regla.Invoke() Then Exit Sub
                    ' The loop stops at the first rule that sets a result, so later rules never
                    ' run. When ValidarCasillasEntregadoLista sets the result, ValidarCuadricula
                    ' is skipped.
                    If Not Me.Casillas.Resultado = CasillaTypeEnum.No_definida Then
                        ' El resultado se ha podido determinar incluso asumiendo incorrecciones.
                        ' Las incorrecciones no impedirían determinar de forma fehaciente el resultado
                        ' En caso que se quisiera asumir esta circunstancia, no habría más que poner el
                        ' código aquí o eliminar la determinación del resultado en la última regla.
                        Exit Sub
                    End If
                Next
                ' Reached only when every rule passed and none of them set a result.
                Me.LastErrorMessage = "Error interno. El algoritmo no ha podido determinar el resultado"
                Me.LogData()
            End If

        End Sub

        Protected Overridable Function ValidarPresenciaCasillasDudosas() As Boolean
            ' Si se ha detectado alguna casilla dudosa, el acuse no es válido dependiendo del umbral que se haya establecido para las dudas
            'Buscamos la presencia de dudas

            Dim listaCasillas = Me.Casillas.Filas.Where(Function(f) f.CasillaIzqda.TipoCasilla <> CasillaTypeEnum.No_definida).Select(Function(f) f.CasillaIzqda).ToList()

            listaCasillas.AddRange(Me.Casillas.Filas.Where(Function(f) f.CasillaDcha.TipoCasilla <> CasillaTypeEnum.No_definida).Select(Function(f) f.CasillaDcha))

            listaCasillas.AddRange(Me.Casillas.CasillasSueltas)

            ' Grid cells of type No_definida are skipped. Loose boxes count whatever their type,
            ' and so do office boxes placed in the grid.
            If listaCasillas.Any(Function(f) f.EstadoMarca = EstadoMarcaEnum.Dudosa) Then
                Me.LastErrorMessage = "Una o más casillas están marcadas como dudosas"
                Me.LogData()
                Return False
            Else
                Return True
            End If

        End Function

        Protected Overridable Function ValidarDatosAcuse() As Boolean
            ' Comprueba que se han entrado los datos requeridos
            If FechaResultado Is Nothing Then
                ' The checks stop at the first missing field. Unlike the other rules, this one
                ' returns without calling LogData.
                Me.LastErrorMessage = "No se ha indicado la fecha de notificación"
                Return False
            ElseIf FechaEscaneo Is Nothing Then
                Me.LastErrorMessage = "No se ha indicado la fecha de escaneo"
                Return False
            ElseIf String.IsNullOrEmpty(Me.Notificador) Then
                Me.LastErrorMessage = "No se ha indicado el notificador"
                Return False
            ElseIf String.IsNullOrEmpty(Me.Sede) Then
                Me.LastErrorMessage = "No se ha indicado la sede"
                Return False
            ElseIf IsNothing(CodigoBarras) OrElse String.IsNullOrEmpty(Me.CodigoBarras.Valor) Then
                Me.LastErrorMessage = "Código de barras no detectado"
                Return False
            Else

                ' The spaces only separate the characters in the message. They are stripped before
                ' the loop, so a space in the barcode is caught by the regex below instead.
                Dim caracteresNoValidos = " \ / : * ? < > "" "
                For Each c In caracteresNoValidos.Replace(" ", "")
                    If CodigoBarras.Valor.Contains(c) Then
                        Me.LastErrorMessage = String.Format("Se ha detectado que el código de barras {0} contiene un carácter no válido '{1}'. El código de barras no puede incluir los siguientes caracteres {2}", CodigoBarras.Valor, c, caracteresNoValidos)

                        Return False

                    End If
                Next

                ' El código de barras debe ser alfanumérico
                Dim regexObj As Regex = New Regex("[^A-Za-z0-9]+")
                ' The pattern rejects anything outside ASCII letters and digits, accented letters
                ' included. Match never returns Nothing: with no hit it returns an unsuccessful
                ' match of Length 0. Value holds only the first run of invalid characters, for
                ' example "-_" for "AB-_C9".
                Dim invalidCharMatch As Match = regexObj.Match(CodigoBarras.Valor)

                If Not invalidCharMatch Is Nothing AndAlso invalidCharMatch.Length > 0 Then
                    Me.LastErrorMessage = String.Format("Se ha detectado que el código de barras contiene un caracteres no válidos: {0}. Sólo se admiten letras y dígitos", invalidCharMatch.Value)
                    Return False
                End If

                If CodigoBarras.Valor.Any(Function(f) Not Char.IsLetterOrDigit(f)) Then
                    Me.LastErrorMessage = String.Format("Se ha detectado que el código de barras {0} contiene caracteres no válidos. Sólo se admiten letras y dígitos", CodigoBarras.Valor)
                    Return False
                End If


                Return True

            End If
        End Function

        ''' <summary>
        ''' Aquellas que solo se puede marcar una de las 2 opciones
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Protected Overridable Function ValidarCasillasExcluyentes() As Boolean
            ' Each column is checked on its own, so one mark on the left and one on the right is
            ' allowed.
            For Each columna In {Me.ColumnaIzquierda, Me.ColumnaDerecha}
                Dim marcadas = columna.Where(Function(f) f.EstadoMarca = EstadoMarcaEnum.Marcada)
                If marcadas.Count() > 1 Then
                    Dim cadenaCasillas = String.Join(", ", marcadas.Select(Function(f) "'" & Me.GetCasillaTypeDescription(f.TipoCasilla) & "'").ToArray())
                    Me.LastErrorMessage = "Las casillas " & cadenaCasillas & " son mutuamente excluyentes. Sólo debe marcar una de ellas por columna"
                    Me.LogData()
                    Return False
                End If
            Next
            Return True
        End Function

        ' Aquellas que solo se puede marcar una de las 2 opciones
        ''' <summary>
        ''' No pueden estar las 2 casillas marcadas al mismo tiempo.
        ''' La casilla EntregadoEnLista solo se debe marcar cuando las casillas AusenteReparto y NoSeHaceCargo estén marcadas en ambas columnas 
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Protected Overridable Function ValidarCasillasEntregadoLista() As Boolean
            ' comprobamos que solo marcan una de las 2
            Dim casillaEntregadoEnLista = Me.GetCasillaPorTipo(CasillaTypeEnum.EntregadoEnLista)
            Dim casillaNoEntregadoEnLista = Me.GetCasillaPorTipo(CasillaTypeEnum.NoEntregadoEnLista)

            Dim casillasExcluyentes As New List(Of Casilla)
            If casillaEntregadoEnLista IsNot Nothing Then
                casillasExcluyentes.Add(casillaEntregadoEnLista)
            End If

            If casillaNoEntregadoEnLista IsNot Nothing Then
                casillasExcluyentes.Add(casillaNoEntregadoEnLista)
            End If

            ' A model without office boxes passes this rule.
            If casillasExcluyentes.Count = 0 Then
                Return True

            Else
                Select Case casillasExcluyentes.Where(Function(f) f.EstadoMarca = EstadoMarcaEnum.Marcada).Count()

                    Case 0 ' Ninguna de las 2; Ok
                        Return True

                    Case 1
                        ' Si se marcan en ambas columnas las dos casillas (Ausente y No Se Hace Cargo) y solo una de ellas, se da como valido
                        ' Obtendra el resultado de esa 
                        Dim casillaMarcada = casillasExcluyentes.Where(Function(f) f IsNot Nothing AndAlso f.EstadoMarca = EstadoMarcaEnum.Marcada).SingleOrDefault()

                        ' Both sides are required. The left mark must be AusenteReparto1 or
                        ' NoSeHaceCargo1, and the right mark AusenteReparto2 or NoSeHaceCargo2. A
                        ' missing mark on either side reads as No_definida and fails. Example:
                        ' Ausente reparto 1ª plus No se hace cargo 2ª plus Entregado oficina gives
                        ' the result EntregadoEnLista.
                        If Not Me.EsEstadoNoFinalPrimeraVisita(Me.TipoCasillaMarcadaIzquierda) Or Not Me.EsEstadoNoFinalSegundaVisita(Me.TipoCasillaMarcadaDerecha) Then
                            Me.LastErrorMessage = String.Format("La casilla '{0}' sólo se debe marcar cuando la casilla 'Ausente'/'No se hace cargo' es la única marcada en ambas columnas", Me.GetCasillaTypeDescription(casillaMarcada))
                            Me.LogData()
                            Return False
                        Else
                            'No hay error y hay resultado
                            Me.LastErrorMessage = String.Empty
                            ' Setting the result here ends ValidarAcuseRecibo's loop before
                            ' ValidarCuadricula runs.
                            Me.Casillas.Resultado = casillaMarcada.TipoCasilla
                            Me.LogData()
                            Return True
                        End If

                    ' Both office boxes are marked.
                    Case Else
                        ' Las 2 marcadas. Esta combinación no es válida
                        Me.LastErrorMessage = String.Format("Las casillas {0} y {1} no pueden marcarse a la vez", Me.GetCasillaTypeDescription(CasillaTypeEnum.EntregadoEnLista), Me.GetCasillaTypeDescription(CasillaTypeEnum.NoEntregadoEnLista))
                        Me.LogData()
                        Return False

                End Select
            End If

        End Function

        ''' <summary>
        ''' Validaciones específicas de la cuadrícula de casillas marcadas
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Protected Overridable Function ValidarCuadricula() As Boolean
            ' Columna izquierda
            Dim listaIzquierda = Me.ColumnaIzquierda
            ' Columna derecha
            Dim listaDerecha = Me.ColumnaDerecha

            ' Primera visita
            Dim casilla1 = CasillaTypeEnum.No_definida
            ' seguna visita
            Dim casilla2 = CasillaTypeEnum.No_definida

            ' comprueba que solo haya un estado marcado de primera visita
            Dim casilla1Marcada = listaIzquierda.Where(Function(f) f.EstadoMarca = EstadoMarcaEnum.Marcada).SingleOrDefault()

            ' SingleOrDefault above would throw with two marked boxes; ValidarCasillasExcluyentes
            ' rejects that case before this rule runs.
            If casilla1Marcada IsNot Nothing Then
                casilla1 = casilla1Marcada.TipoCasilla
            End If

            ' Comprueba que solo ha y marcado un estado final de 2ª visita
            casilla2 = CasillaTypeEnum.No_definida

            Dim casilla2Marcada = listaDerecha.Where(Function(f) f.EstadoMarca = EstadoMarcaEnum.Marcada).SingleOrDefault()

            If casilla2Marcada IsNot Nothing Then
                casilla2 = casilla2Marcada.TipoCasilla
            End If

            'Establecemos el resultado por las marcas encontradas

            If casilla1 = CasillaTypeEnum.No_definida And casilla2 = CasillaTypeEnum.No_definida Then
                ' No se han detectado casillas
                Me.LastErrorMessage = "No se han detectado casillas marcadas"
                Me.LogData()
                Return False

            ElseIf casilla1 <> CasillaTypeEnum.No_definida And casilla2 = CasillaTypeEnum.No_definida Then
                ' Hay estado en primera visita y no hay en segunda
                Me.LastErrorMessage = String.Empty
                Me.Casillas.Resultado = casilla1
                ' A lone first-visit mark becomes the result, whether final or not. Example:
                ' AusenteReparto1 alone gives AusenteReparto1.
                Me.LogData()
                Return True

            ElseIf casilla1 = CasillaTypeEnum.No_definida And casilla2 <> CasillaTypeEnum.No_definida Then
                ' IF Si no hay estado en primera visita y hay en segunda visita
                If Me.EsEstadoNoFinalSegundaVisita(casilla2) Then

                    ' Si no hay en primera visita un estado no final de primera visita es incorrecto
                    Dim cadena = CType([Enum].GetValues(GetType(CasillaTypeEnum)), CasillaTypeEnum()) _
                        .Where(Function(f) Me.EsEstadoNoFinalPrimeraVisita(f)) _
                        .Select(Function(f) GetCasillaTypeDescription(f)) _
                        .Aggregate(Function(acum, sig) acum & " ó " & sig)

                    ' With no first-visit mark, a non-final second-visit mark is rejected.
                    ' Aggregate throws on an empty sequence, so EsEstadoNoFinalPrimeraVisita must
                    ' accept at least one enum value.
                    Me.LastErrorMessage = "Si se marca " + GetCasillaTypeDescription(casilla2) + " es obligatorio marcar alguna de las casilla " + cadena
                    Me.LogData()
                    Return False

                Else
                    ' Any other right-column mark is accepted without a first-visit mark. Example:
                    ' an empty left column with Fallecido on the right gives Fallecido.
                    Me.LastErrorMessage = String.Empty
                    Me.Casillas.Resultado = casilla2
                    Me.LogData()

                    Return True

                End If

            ElseIf casilla1 <> CasillaTypeEnum.No_definida And casilla2 <> CasillaTypeEnum.No_definida Then
                ' Hay estado en primera visita y hay en segunda visita

                Dim esEstadoFinal = Me.EsEstadoFinal(casilla1)
                ' A final first-visit state, such as EntregadoDomicilio, allows no second-visit
                ' mark at all.
                If esEstadoFinal Then
                    ' Si el estado es final en primera visita; no se permite marcar casilla en segunda visita
                    Me.LastErrorMessage = String.Format("Si se marca un estado final en 1ª visita ({0}), no se permite marcar una casilla en segunda visita ({1}) ", Me.GetCasillaTypeDescription(casilla1), Me.GetCasillaTypeDescription(casilla2))
                    Me.LogData()
                    Return False
                Else
                    ' El estado de primera visita es un estado no final, cualquiera
                    If Not Me.EsEstadoNoFinalPrimeraVisita(casilla1) Then
                        ' No es segunda visita
                        Dim cadenaInadecuada = CType([Enum].GetValues(GetType(CasillaTypeEnum)), CasillaTypeEnum()) _
                                   .Where(Function(f) Me.EsEstadoNoFinalPrimeraVisita(f)) _
                                   .Select(Function(f) GetCasillaTypeDescription(f)) _
                                   .Aggregate(Function(acum, sig) acum & ", " & sig)
                        Me.LastErrorMessage = String.Format("Si se marca una casilla en 2ª visita, la casilla marcada en 1ª visita debe ser una de las siguientes: {0}", cadenaInadecuada)
                        Me.LogData()
                        Return False

                    Else
                        If Me.EsEstadoFinal(casilla2) Then
                            ' DireccionIncorrecta is a final state and sits in the right column,
                            ' but it is still rejected as a second-visit mark.
                            If casilla2 = CasillaTypeEnum.DireccionIncorrecta Then
                                ' Dirección incorrecta solo se permite en primera visita
                                Me.LastErrorMessage = "La casilla 'Dirección incorrecta' no se permite marcar en segunda visita"
                                Me.LogData()
                                Return False
                            Else
                                ' Estado final en la segunda visita. La primera es un estado no final de primera visita
                                Me.LastErrorMessage = String.Empty
                                ' Example: AusenteReparto1 then Rehusado gives Rehusado.
                                Me.Casillas.Resultado = casilla2
                                Me.LogData()
                                Return True
                            End If
                        Else
                            ' No es estado final en la 2ª visita
                            Me.LastErrorMessage = String.Empty
                            ' Example: NoSeHaceCargo1 then AusenteReparto2 gives AusenteReparto2.
                            Me.Casillas.Resultado = casilla2
                            Me.LogData()
                            Return True
                        End If
                    End If

                End If
            Else
                Me.LastErrorMessage = "Error en el algoritmo de evaluación de la cuadrícula. Se ha llegado al final sin devolver un resultado"
                Me.LogData()
                Return False
            End If
        End Function

        Protected Overridable Sub LogData()
            SimpleLog.Log(New String("="c, 80), False)
            SimpleLog.Log(String.Format("Modelo {0}", Me.Name), False)
            ' Within ValidarAcuseRecibo, LogData runs only after ValidarDatosAcuse has passed, so
            ' CodigoBarras is set here.
            SimpleLog.Log(String.Format("Notificación {0}", Me.CodigoBarras.Valor), False)
            SimpleLog.Log(String.Format("Umbral dudosas {0}. Umbral de marcadas {1}", Me.Casillas.Umbral_Dudosos, Me.Casillas.Umbral_Marcados), False)
            SimpleLog.Log(String.Format("Si el porcentaje de una casilla es inferior a {0}, se considera no marcada", Me.Casillas.Umbral_Dudosos), False)
            SimpleLog.Log(String.Format("Si el porcentaje de una casilla es igual o superior a {0}, pero inferior a {1}, se considera dudosa", Me.Casillas.Umbral_Dudosos, Me.Casillas.Umbral_Marcados), False)
            SimpleLog.Log(String.Format("Si el porcentaje de una casilla es igual o superior a {0}, se considera marcada", Me.Casillas.Umbral_Marcados), False)
            SimpleLog.Log(New String("-"c, 80), False)

            For Each fila In Me.Casillas.Filas.OrderBy(Function(f) f.NumeroFila)
                Dim etiquetaIzqda = String.Empty
                Dim etiquetaDcha = String.Empty
                Dim datosIzqda As String = New String(" "c, 8)
                Dim datosDcha As String = New String(" "c, 8)

                If fila.CasillaIzqda IsNot Nothing AndAlso fila.CasillaIzqda.TipoCasilla <> CasillaTypeEnum.No_definida Then
                    ' Rounded to two decimals and padded to four characters; longer values are not
                    ' cut. For example, 3 prints as "3   ".
                    datosIzqda = Math.Round(fila.CasillaIzqda.PorcentajePintados, 2).ToString().PadRight(4)
                    datosIzqda += vbTab

                    ' Doubtful boxes are printed as X too; only NoMarcada prints blank.
                    If fila.CasillaIzqda.EstadoMarca <> EstadoMarcaEnum.NoMarcada Then
                        datosIzqda += "X"
                    Else
                        datosIzqda += " "
                    End If
                Else
                    datosIzqda += " "
                End If

                If fila.CasillaDcha IsNot Nothing AndAlso fila.CasillaDcha.TipoCasilla <> CasillaTypeEnum.No_definida Then

                    If fila.CasillaDcha.EstadoMarca <> EstadoMarcaEnum.NoMarcada Then
                        datosDcha = "X"
                    Else
                        datosDcha = " "
                    End If
                    datosDcha += vbTab
                    datosDcha += Math.Round(fila.CasillaDcha.PorcentajePintados, 2).ToString().PadRight(4)
                Else
                    datosDcha = " "
                End If

                ' Labels are padded to the longest label of all rows so that the right-hand data
                ' lines up.
                etiquetaIzqda = fila.GetEtiqueta().PadRight(Me.Casillas.Filas.Max(Function(f) f.GetEtiqueta().Length))

                SimpleLog.Log(String.Format("{0} {1} {2}", datosIzqda, etiquetaIzqda, datosDcha), False)

            Next

            For Each casillaSuelta In Me.Casillas.CasillasSueltas
                SimpleLog.Log(String.Format("{0} {1} {2}", casillaSuelta.Etiqueta, casillaSuelta.EstadoMarca, casillaSuelta.PorcentajePintados), False)
            Next


            If Not String.IsNullOrEmpty(Me._LastErrorMessage) Then
                SimpleLog.Log(String.Format("Mensaje = {0}", Me._LastErrorMessage), False)
            End If
            ' On rejection this logs No_definida, since no rule sets a result before failing.
            SimpleLog.Log(String.Format("Evaluacion = {0}", Me.Casillas.Resultado.ToString()), False)

        End Sub

        Protected Overridable Function GetCasillaPorTipo(tipo As CasillaTypeEnum) As Casilla
            Dim casillaIzqda = Me.Casillas.Filas.Select(Function(f) f.CasillaIzqda).Where(Function(f) f.TipoCasilla = tipo).FirstOrDefault()

            Dim casillaDcha = Me.Casillas.Filas.Select(Function(f) f.CasillaDcha).Where(Function(f) f.TipoCasilla = tipo).FirstOrDefault()

            Dim casillaSuelta As Casilla = Me.Casillas.CasillasSueltas.Where(Function(f) f.TipoCasilla = tipo).FirstOrDefault()
            ' A loose box of the requested type takes precedence over any grid cell of that type.
            If casillaSuelta IsNot Nothing Then
                Return casillaSuelta
            End If

            If casillaIzqda Is Nothing And casillaDcha Is Nothing Then
                Return Nothing
            ElseIf casillaIzqda Is Nothing And Not casillaDcha Is Nothing Then
                Return casillaDcha
            ElseIf Not casillaIzqda Is Nothing And casillaDcha Is Nothing Then
                Return casillaIzqda
            Else
                ' Las dos existen
                If casillaIzqda.EstadoMarca = EstadoMarcaEnum.Marcada Then
                    ' Si está marcada casillaIzqda, no necesitadmos ver la derecha
                    Return casillaIzqda
                ElseIf casillaDcha.EstadoMarca = EstadoMarcaEnum.Marcada Then
                    ' Si no está marcada la izquierda, y si está la derecha
                    Return casillaDcha
                ElseIf casillaIzqda.EstadoMarca = EstadoMarcaEnum.Dudosa Then
                    Return casillaIzqda
                ElseIf casillaDcha.EstadoMarca = EstadoMarcaEnum.Dudosa Then
                    Return casillaDcha
                Else
                    Return casillaIzqda
                End If
            End If

        End Function

        Public Overridable Function GetCasillaTypeDescription(casilla As Casilla) As String
            Return GetCasillaTypeDescription(casilla.TipoCasilla)
        End Function

        Public Overridable Function GetCasillaTypeDescription(tipoCasilla As CasillaTypeEnum) As String

            Select Case tipoCasilla
                Case CasillaTypeEnum.No_definida
                    Return "No definida"

                Case CasillaTypeEnum.EntregadoDomicilio
                    Return "Entregado domicilio"

                Case CasillaTypeEnum.DireccionIncorrecta
                    Return "Dirección incorrecta"

                Case CasillaTypeEnum.AusenteReparto1
                    Return "Ausente reparto 1ª"

                Case CasillaTypeEnum.AusenteReparto2
                    Return "Ausente reparto 2ª"

                Case CasillaTypeEnum.Desconocido
                    Return "Desconocido/a"

                Case CasillaTypeEnum.Fallecido
                    Return "Fallecido/a"

                Case CasillaTypeEnum.Rehusado
                    Return "Rehusado"

                Case CasillaTypeEnum.NoSeHaceCargo1
                    Return "No se hace cargo 1ª"

                Case CasillaTypeEnum.NoSeHaceCargo2
                    Return "No se hace cargo 2ª"

                Case CasillaTypeEnum.EntregadoEnLista
                    Return "Entregado oficina"

                Case CasillaTypeEnum.NoEntregadoEnLista
                    Return "No entregado oficina"

                Case CasillaTypeEnum.AvisoLlegadaBuzon
                    Return "Aviso llegada buzón"

                Case CasillaTypeEnum.Personalizada
                    Return "Personalizada"

                ' Types not listed give an empty string, so messages show '' for them.
                Case Else
                    Return String.Empty
            End Select

        End Function

        ''' <summary>
        ''' ¿Es una casilla considerada como estado final en primera o segunda visita?
        ''' </summary>
        ''' <param name="estado"></param>
        ''' <returns></returns>
        Public Overridable Function EsEstadoFinal(estado As CasillaTypeEnum) As Boolean
            Select Case estado
                ' DireccionIncorrecta counts as final here, yet ValidarCuadricula still rejects it
                ' on the second visit.
                Case CasillaTypeEnum.EntregadoDomicilio,
                     CasillaTypeEnum.DireccionIncorrecta,
                     CasillaTypeEnum.Desconocido,
                     CasillaTypeEnum.Rehusado,
                     CasillaTypeEnum.Fallecido
                    Return True
                Case Else
                    Return False
            End Select
        End Function

        ''' <summary>
        ''' ¿Es una casilla considerada como estado no final?
        ''' </summary>
        ''' <param name="estado"></param>
        ''' <returns></returns>
        Public Overridable Function EsEstadoNoFinal(estado As CasillaTypeEnum) As Boolean
            Select Case estado
                Case CasillaTypeEnum.NoSeHaceCargo1, CasillaTypeEnum.AusenteReparto1, CasillaTypeEnum.AusenteReparto2, CasillaTypeEnum.NoSeHaceCargo2
                    Return True
                Case Else
                    Return False
            End Select
        End Function

        ''' <summary>
        ''' Es un acuse estado no final de primera visita?
        ''' </summary>
        ''' <param name="estado"></param>
        ''' <returns></returns>
        Public Overridable Function EsEstadoNoFinalPrimeraVisita(estado As CasillaTypeEnum) As Boolean
            Select Case estado
                ' These two decide which left marks allow a second-visit mark and an office mark.
                Case CasillaTypeEnum.NoSeHaceCargo1, CasillaTypeEnum.AusenteReparto1
                    Return True
                Case Else
                    Return False
            End Select
        End Function

        ''' <summary>
        ''' Es un acuse estado de segunda visita?
        ''' </summary>
        ''' <param name="estado"></param>
        ''' <returns></returns>
        Public Overridable Function EsEstadoNoFinalSegundaVisita(estado As CasillaTypeEnum) As Boolean
            Select Case estado
                Case CasillaTypeEnum.AusenteReparto2, CasillaTypeEnum.NoSeHaceCargo2
                    Return True
                Case Else
                    Return False
            End Select
        End Function

        Public Overridable Function GetListaEstados() As List(Of CasillaTypeEnum)
            Dim lista As New List(Of CasillaTypeEnum)
            For Each fila In Me.Casillas.Filas
                For Each casillaFila In {fila.CasillaIzqda, fila.CasillaDcha}
                    ' Collects distinct types in first-seen order: left before right in each row,
                    ' then loose boxes. No_definida is kept when present.
                    If Not lista.Contains(casillaFila.TipoCasilla) Then
                        lista.Add(casillaFila.TipoCasilla)
                    End If
                Next
            Next

            For Each casillaSuelta In Me.Casillas.CasillasSueltas
                If Not lista.Contains(casillaSuelta.TipoCasilla) Then
                    lista.Add(casillaSuelta.TipoCasilla)
                End If
            Next
            Return lista
        End Function
        ''' <summary>
        ''' Devuelve la descripción de cada casilla marcada con estado final
        ''' en primera o segunda visita
        ''' </summary>
        ''' <returns></returns>
        Public Overridable Function GetListaEstadosFinales() As List(Of CasillaTypeEnum)
            ' The order follows GetListaEstados.
            Return Me.GetListaEstados.Where(Function(f) Me.EsEstadoFinal(f)).ToList
        End Function

        Public Overridable Function GetListaEstadosNoFinales1() As List(Of CasillaTypeEnum)
            Return Me.GetListaEstados.Where(Function(f) Me.EsEstadoNoFinalPrimeraVisita(f)).ToList
        End Function

        Public Overridable Function GetListaEstadosNoFinales2() As List(Of CasillaTypeEnum)
            Return Me.GetListaEstados.Where(Function(f) Me.EsEstadoNoFinalSegundaVisita(f)).ToList
        End Function

        ''' <summary>
        ''' Devuelve las casillas resultado
        ''' </summary>
        ''' <returns></returns>
        Public Overridable Function DevolverCasillasResultados() As List(Of Casilla)
            ' Obtiene todas las casillas
            Dim listaCasillas = Me.ColumnaIzquierda.ToList()

            ' ToList above copies the cached column, so these AddRange calls never change
            ' ColumnaIzquierda. Deduplication is by type and the first instance wins. A type found
            ' in both columns, such as EntregadoDomicilio, therefore comes back as the left box.
            listaCasillas.AddRange(Me.ColumnaDerecha.Where(Function(f) Not listaCasillas.Any(Function(g) g.TipoCasilla = f.TipoCasilla)))

            listaCasillas.AddRange(Me.Casillas.Filas.Select(Function(f) f.CasillaIzqda).Where(Function(f) Not listaCasillas.Any(Function(g) g.TipoCasilla = f.TipoCasilla)))

            listaCasillas.AddRange(Me.Casillas.Filas.Select(Function(f) f.CasillaDcha).Where(Function(f) Not listaCasillas.Any(Function(g) g.TipoCasilla = f.TipoCasilla)))

            listaCasillas.AddRange(Me.Casillas.CasillasSueltas.Where(Function(f) Not listaCasillas.Any(Function(g) g.TipoCasilla = f.TipoCasilla)))

            ' No_definida cells are dropped only here, after the per-type deduplication. ToList
            ' copies the matches, so removing items does not disturb the loop.
            For Each casillaNoDefined In listaCasillas.Where(Function(f) f.TipoCasilla = CasillaTypeEnum.No_definida).ToList()
                listaCasillas.Remove(casillaNoDefined)
            Next

            Return listaCasillas
        End Function

    End Class

End Namespace

Namespace DigiIdentidad.OMR.Acuses

''' <summary>
''' Map del acuse de recibo con códigos de barras nuevos
''' </summary>
Public Class AcuseReciboValteria8x8
    Inherits AcuseRecibo

    ''' <summary>
    ''' Layout with 8 rows per column, two loose boxes and a QR or ITF barcode; outcomes that
    ''' conflict across columns or visits are rejected.
    ''' </summary>
    Sub New()
        Id = "Valteria8x8"
        Name = "Valteria 8x8"
        RequiereRealzadoAdicional = False


        With Casillas
            .NumCasillasColumnaIzqda = 8                  'El Modelo de acuse tiene 8 Filas
            .NumCasillasColumnaDcha = 8                   'El Modelo de acuse tiene 8 Filas
            .ToleranciaAlineacionVertical_mm = 0.75
            .ToleranciaAlineacionHorizontal_mm = 0.75
            .AnchuraMinimaCasilla_mm = 2.2                'Ancho mínimo de una casilla
            .AnchuraMaximaCasilla_mm = 2.7                'Ancho máximo de una casilla

            .AlturaMinimaCasilla_mm = 3.4                 'Alto mínimo de una casilla
            .AlturaMaximaCasilla_mm = 3.9                 'Alto máximo de una casilla

            ' Both thresholds are fractions of painted area.
            .Umbral_Dudosos = 0.1                         'Por debajo = CASILLA PODRIA ESTAR DUDOSA
            .Umbral_Marcados = 0.15                       'Por encima, CASILLA SEGURO MARCADA

            'EntregadoDomicilio
            .Filas.Add(New Fila(1, CasillaTypeEnum.EntregadoDomicilio, CasillaTypeEnum.EntregadoDomicilio, Me))
            'Dirección incorrecta
            .Filas.Add(New Fila(2, CasillaTypeEnum.DireccionIncorrecta, CasillaTypeEnum.DireccionIncorrecta, Me))
            '1a y 2a visita ausente
            .Filas.Add(New Fila(3, CasillaTypeEnum.AusenteReparto1, CasillaTypeEnum.AusenteReparto2, Me))
            'Desconocido
            .Filas.Add(New Fila(4, CasillaTypeEnum.Desconocido, CasillaTypeEnum.Desconocido, Me))
            'Fallecido
            .Filas.Add(New Fila(5, CasillaTypeEnum.Fallecido, CasillaTypeEnum.Fallecido, Me))
            'Rehusado
            .Filas.Add(New Fila(6, CasillaTypeEnum.Rehusado, CasillaTypeEnum.Rehusado, Me))
            '1 y 2 no se hace cargo
            .Filas.Add(New Fila(7, CasillaTypeEnum.NoSeHaceCargo1, CasillaTypeEnum.NoSeHaceCargo2, Me))
            'Aviso de llegada BUZON
            .Filas.Add(New Fila(8, CasillaTypeEnum.AvisoLlegadaBuzon, CasillaTypeEnum.AvisoLlegadaBuzon, Me))


            ' Height 3.3 / 2 = 1.65, half of a row box's usual height.
            .CasillasSueltas.Add(New CasillaAislada(CasillaTypeEnum.EntregadoEnLista, "Entregado") With {
                .DesplazamientoX = -42,
                .DesplazamientoY = 15.88,
                .AnchoCasilla = 3.5,
                .AltoCasilla = 3.3 / 2})

        End With

        With CodigoBarras
            .DebajoDeCasillas = False
            ' Cleared first so no previously listed barcode types remain alongside QR and ITF.
            .TiposEsperados.Clear()
            .TiposEsperados.AddRange({GdPicture9.Barcode1DReaderType.BarcodeQRCode, GdPicture9.Barcode1DReaderType.BarcodeITF})

            .Localizacion = New LocalizacionOffsetCasilla With {
                .DesplazamientoHorizontalCodigoBarras_mm = -105,
                .DesplazamientoVerticalCodigoBarras_mm = 0,
                .AnchuraCodigoBarras_mm = 50,
                .AlturaCodigoBarras_mm = 5,
                .BuscarMinimoBlobContenedor = True}
        End With

    End Sub

#Region "Marcas de las casillas"
    ''' <summary>
    ''' Relies on row 8 holding AvisoLlegadaBuzon in both columns; without such a row this returns
    ''' Nothing and reading EstadoMarca fails.
    ''' </summary>
    Public ReadOnly Property AvisoLlegadaBuzon1 As Casilla
        Get
            Return Casillas.Filas.Select(Function(f) f.CasillaIzqda).FirstOrDefault(Function(f) f.TipoCasilla = CasillaTypeEnum.AvisoLlegadaBuzon)
        End Get
    End Property
    Public ReadOnly Property AvisoLlegadaBuzon2 As Casilla
        Get
            Return Casillas.Filas.Select(Function(f) f.CasillaDcha).FirstOrDefault(Function(f) f.TipoCasilla = CasillaTypeEnum.AvisoLlegadaBuzon)
        End Get
    End Property
    ''' <summary>
    ''' Single throws unless exactly one loose box of type EntregadoEnLista exists.
    ''' </summary>
    Public ReadOnly Property EntregadoOficina As Casilla
        Get
            Return Casillas.CasillasSueltas.Where(Function(f) f.TipoCasilla = CasillaTypeEnum.EntregadoEnLista).Single()
        End Get
    End Property
#End Region

    ''' <summary>
    ''' NoSeHaceCargo2 is final while NoSeHaceCargo1 is not; AvisoLlegadaBuzon and EntregadoEnLista
    ''' are never final.
    ''' </summary>
    Public Overrides Function EsEstadoFinal(estado As CasillaTypeEnum) As Boolean
        Select Case estado
            Case CasillaTypeEnum.EntregadoDomicilio,
                 CasillaTypeEnum.DireccionIncorrecta,
                 CasillaTypeEnum.Desconocido,
                 CasillaTypeEnum.Fallecido,
                 CasillaTypeEnum.Rehusado,
                 CasillaTypeEnum.NoSeHaceCargo2
                Return True
            Case Else
                Return False
        End Select
    End Function


    Public Overrides Function EsEstadoNoFinal(estado As CasillaTypeEnum) As Boolean
        Select Case estado
            Case CasillaTypeEnum.NoSeHaceCargo1,
                 CasillaTypeEnum.AusenteReparto1,
                 CasillaTypeEnum.AusenteReparto2
                Return True
            Case Else
                Return False
        End Select
    End Function

    Public Overrides Function EsEstadoNoFinalSegundaVisita(estado As CasillaTypeEnum) As Boolean
        Select Case estado
            Case CasillaTypeEnum.AusenteReparto2
                Return True
            Case Else
                Return False
        End Select
    End Function

    Public Overrides Sub ValidarAcuseRecibo()
        ' Every early exit below leaves No_definida unless a branch sets a result.
        Casillas.Resultado = CasillaTypeEnum.No_definida 'Asumir el peor de los casos

        If Me.OmrOk Then
            'LOGICA:
            'Nota: Todos los acuses tienen la primera columna sin casillas marcadas, se puede interpretar como lavado de cara
            'que se aprovecha para muchas comprovaciones:
            '1) Marcas de muchos selectores personalizados en todos los acuses, lo marcan en la izquierda
            '2) La discriminación entre un dudoso por blobs y un marcado claro por bobls es la cantidad de blobs detectados
            '3) La fila de AUSENTE  2ª visita admite codigo de barras pero muy desplazado respecto a las casillas, solo admite lavado de cara.

            Dim ListaValidaciones As New List(Of Func(Of Boolean))
            'Validar datos contenidos en el AR
            ListaValidaciones.Add(AddressOf Me.ValidarDatosAcuse)
            'Primera gran validacion, parar el proceso si tiene casillas dudosas
            ListaValidaciones.Add(AddressOf Me.ValidarPresenciaCasillasDudosas)
            'Segunda gran validación, comprobar casillas excluyentes
            ListaValidaciones.Add(AddressOf Me.ValidarCasillasExcluyentes)

            ' Order matters: a failed validation, or one that sets a non-zero Resultado, stops the
            ' rest from running.
            For Each Validacion In ListaValidaciones
                If Not Validacion.Invoke() Then Exit Sub
                If Me.Casillas.Resultado <> 0 Then Exit Sub
            Next

            'PRE-VALIDARCUADRICULA: Solventar situaciones previas especiales. Si se consigue solventar algo, 
            'hacer un RETURN y terminar el proceso.
            If Me.AvisoLlegadaBuzon1.EstadoMarca = EstadoMarcaEnum.Marcada Then
                Me.LastErrorMessage = String.Format("La casilla '{0}' nunca se puede marcar en primera visita", GetCasillaTypeDescription(CasillaTypeEnum.AvisoLlegadaBuzon))
                Me.LogData()
                Me.Casillas.Resultado = CasillaTypeEnum.No_definida
                Exit Sub
            End If

            'Tercera gran validacion. La notificación no puede ser totalmente marcada a nivel cuadricula
            If Not Me.ValidarCuadricula() Then Exit Sub

            'POST-VALIDARCUADRICULA: Solventar situaciones posteriores especiales, tomando como partida el resultado de validarcuadricula.
            If Me.Casillas.Resultado = CasillaTypeEnum.EntregadoDomicilio Then
                If Me.AvisoLlegadaBuzon2.EstadoMarca = EstadoMarcaEnum.Marcada Then
                    'No debería haber ninguna casilla marcada, ni la segunda ni la tercera.
                    Me.LastErrorMessage = String.Format("Si se marca '{0}' no se puede marcar ninguna casilla '{1}'",
                                                        GetCasillaTypeDescription(CasillaTypeEnum.EntregadoDomicilio),
                                                        GetCasillaTypeDescription(CasillaTypeEnum.AvisoLlegadaBuzon))
                    Me.LogData()
                    Me.Casillas.Resultado = CasillaTypeEnum.No_definida
                    Exit Sub

                ElseIf Me.EntregadoOficina.EstadoMarca <> EstadoMarcaEnum.Marcada Then
                    'Si en primeravisita hay destino final, debe existir su casilla correspondiente  marcada
                    Me.LastErrorMessage = String.Format("Si se marca '{0}' la casilla '{1}' también debe marcarse",
                                                        GetCasillaTypeDescription(CasillaTypeEnum.EntregadoDomicilio),
                                                        GetCasillaTypeDescription(Me.EntregadoOficina))
                    Me.LogData()
                    Me.Casillas.Resultado = CasillaTypeEnum.No_definida
                    Exit Sub
                End If
                Me.LogData()
                Exit Sub

            ElseIf Me.EsEstadoFinal(Me.Casillas.Resultado) Then
                'De momento se relaja esta validación, ya que debido a los códigos de barras puede ocurrir que se detecte el código de barras 
                'acto seguido después de las casillas, se lea el punto del código y se detecte como una marca.

                For Each CasillaMarcada In {Me.EntregadoOficina, Me.AvisoLlegadaBuzon2}.Where(Function(f) f.EstadoMarca = EstadoMarcaEnum.Marcada)
                    Dim ListadoEstadosPosibles = String.Join(", ", Me.GetListaEstadosFinales().Select(Function(f) "'" & Me.GetCasillaTypeDescription(f) & "'"))
                    Me.LastErrorMessage = String.Format("Si se marca el estado final '{0}' no se puede marcar la casilla '{1}'",
                                                    Me.GetCasillaTypeDescription(Me.Casillas.Resultado),
                                                    Me.GetCasillaTypeDescription(CasillaMarcada))
                    Me.LogData()
                    Me.Casillas.Resultado = CasillaTypeEnum.No_definida
                    Exit Sub
                Next
                Me.LogData()
                Exit Sub
            ElseIf Me.EsEstadoNoFinalPrimeraVisita(Me.Casillas.Resultado) Then
                For Each CasillaMarcada In {Me.EntregadoOficina, Me.AvisoLlegadaBuzon2}.Where(Function(f) f.EstadoMarca = EstadoMarcaEnum.Marcada)
                    'Si en primera visita hay destino no final, no debería haber ninguna casilla marcada en segunda visita: ni final, enntregado, no se hace cargo...
                    Me.LastErrorMessage = String.Format("Si se marca la casilla '{0}' en primera visita no se puede marcar la casilla '{1}'",
                                                    Me.GetCasillaTypeDescription(Me.Casillas.Resultado),
                                                    Me.GetCasillaTypeDescription(CasillaMarcada))
                    Me.LogData()
                    Me.Casillas.Resultado = CasillaTypeEnum.No_definida
                    Exit Sub
                Next
                Me.LogData()
                Exit Sub
            ElseIf Me.EsEstadoNoFinalSegundaVisita(Me.Casillas.Resultado) Then
                If Me.EntregadoOficina.EstadoMarca <> EstadoMarcaEnum.Marcada Then
                    'No había referencia marcada en primera visita
                    Me.LogData()
                    Exit Sub

                ElseIf Me.AvisoLlegadaBuzon2.EstadoMarca = EstadoMarcaEnum.Marcada Then
                    'Walla! Todo ok
                    Me.Casillas.Resultado = Me.EntregadoOficina.TipoCasilla
                    Me.LogData()
                    Exit Sub
                Else
                    'Requerimos que bueno, alguna de las casillas de segunda visita esté marcada.....
                    Me.LastErrorMessage = String.Format("La casilla '{0}' requiere marcar alguna de las casillas '{1}'",
                                                        Me.GetCasillaTypeDescription(Me.EntregadoOficina),
                                                        Me.GetCasillaTypeDescription(CasillaTypeEnum.AvisoLlegadaBuzon))
                    Me.LogData()
                    Me.Casillas.Resultado = CasillaTypeEnum.No_definida
                    Exit Sub
                End If
            End If

            ' Reached when ValidarCuadricula leaves a result outside every category above.
            Me.LastErrorMessage = String.Format("Error inesperado. No se ha conseguido evaluar la notificación")
            Me.LogData()
            Me.Casillas.Resultado = CasillaTypeEnum.No_definida
        End If
    End Sub

    ''' <summary>
    ''' Only the two list-delivery types get labels of their own; the rest come from the base class.
    ''' </summary>
    Public Overrides Function GetCasillaTypeDescription(tipoCasilla As CasillaTypeEnum) As String
        Select Case tipoCasilla
            Case CasillaTypeEnum.EntregadoEnLista
                Return "Entregado"
            Case CasillaTypeEnum.NoEntregadoEnLista
                Return "NO entregado en oficina"
            Case Else
                Return MyBase.GetCasillaTypeDescription(tipoCasilla)
        End Select
    End Function

    Public Overrides Function DevolverCasillasResultados() As List(Of Casilla)
        Dim CasillasOut = MyBase.DevolverCasillasResultados()
        ' ToList takes a copy so that removing from CasillasOut does not change the list being
        ' enumerated.
        For Each CasillaVisita In CasillasOut.Where(Function(f) f.TipoCasilla = CasillaTypeEnum.AvisoLlegadaBuzon).ToList()
            CasillasOut.Remove(CasillaVisita)
        Next
        For Each CasillaInternoOficina In CasillasOut.Where(Function(f) f.TipoCasilla = CasillaTypeEnum.EntregadoEnLista).ToList()
            CasillasOut.Remove(CasillaInternoOficina)
        Next

        ' Output always carries exactly one EntregadoEnLista entry, newly created, so it carries
        ' no mark state from the scanned box.
        CasillasOut.Add(New Casilla(CasillaTypeEnum.EntregadoEnLista, "Entregado en oficina"))
        Return CasillasOut
    End Function
End Class
End Namespace

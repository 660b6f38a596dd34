Imports Lorvivex.DigiIdentidad.Core
Imports Lorvivex.DigiIdentidad.OMR.Acuses

Public Class EvaluadorDocumentosDudosos

#Region "Inicializaciones"

    ''' <summary>
    ''' The dictionary holds the same list instances that CargarReglas fills afterwards, so rules
    ''' added later are still seen through Reglas.
    ''' </summary>
    Sub New()
        Reglas.Add(ntnTipoDocumento.AcuseRecibo, ReglasDudosoAcuseRecibo)
        Reglas.Add(ntnTipoDocumento.Cheque, ReglasDudosoCheque)
        Reglas.Add(ntnTipoDocumento.CodigoBarras, ReglasDudosoCodigoBarras)
        Reglas.Add(ntnTipoDocumento.DocumentoIdentidad, ReglasDudosoDocumentoIdentidad)
        CargarReglas()
    End Sub

#End Region

#Region "Propiedades"

    ''' <summary>
    ''' Reglas para acuses de recibo
    ''' </summary>
    ''' <remarks></remarks>
    Private ReglasDudosoAcuseRecibo As New List(Of Func(Of IntnDocumentoIdentidad, Boolean))

    ''' <summary>
    ''' Reglas para identificaciones
    ''' </summary>
    ''' <remarks></remarks>
    Private ReglasDudosoDocumentoIdentidad As New List(Of Func(Of IntnDocumentoIdentidad, Boolean))

    ''' <summary>
    ''' Reglas para cheques
    ''' </summary>
    ''' <remarks></remarks>
    Private ReglasDudosoCheque As New List(Of Func(Of IntnDocumentoIdentidad, Boolean))

    ''' <summary>
    ''' Reglas para codigos de barras
    ''' </summary>
    ''' <remarks></remarks>
    Private ReglasDudosoCodigoBarras As New List(Of Func(Of IntnDocumentoIdentidad, Boolean))

    ''' <summary>
    ''' Diccionario que relaciona el tipo de documento con el grupo de reglas de dudoso
    ''' </summary>
    ''' <remarks></remarks>
    Private Reglas As New Dictionary(Of ntnTipoDocumento, List(Of Func(Of IntnDocumentoIdentidad, Boolean)))

#End Region

#Region "Métodos Públicos"

    ''' <summary>
    ''' Determina si un documento de identidad es dudoso de ser una identidad no válida.
    ''' </summary>
    ''' <param name="documento">El documento sobre el que se va a determinar su carácter dudoso.
    ''' El tipo de documento debe estar definido y ser coherente con resto de parámetros.</param>
    ''' <returns>True si debe ser verificado manualmente</returns>
    ''' <remarks>Debe elegirse adecuadamente el subtipo, de lo contrario el sistema puede lanzar
    ''' errores de cast (por ejemplo un TipoDocumento de tipo CodigoBarras se espera que venga en documento como un DigiIdentidad.Core.Clases.IntnDocumentoIdentidadCodigoBarras)</remarks>
    Public Function EsDudoso(ByVal documento As Core.IntnDocumentoIdentidad) As Boolean
        Dim resultado As Boolean
        If (documento.TipoDeDocumento = Core.ntnTipoDocumento.AcuseRecibo) Then
            'Ejecutamos la validación del acuse
            'La validación pudo realizarse en el proceso desatendido para que no se ralentizase
            '    el proceso interactivo, o en el interactivo si contiene un error.
            documento.ResultadoAcuseRecibo.ValidarAcuseRecibo()
            'Si el acuse es inválido, obtenemos la información del error
            'Es posible que el límite del OMR haya sido inferior al rasgo del ruido
            If documento.ResultadoAcuseRecibo.Casillas.Resultado = CasillaTypeEnum.No_definida Then
                documento.ResultadoAcuseRecibo.LastErrorMessage = documento.ResultadoAcuseRecibo.LastErrorMessage
            End If
            ' Any stops at the first rule that returns True, so rule order matters: each earlier
            ' rule checks for Nothing before a later rule dereferences that member.
            resultado = Reglas(ntnTipoDocumento.AcuseRecibo).Any(Function(x) x(documento))
        ElseIf (documento.TipoDeDocumento = Core.ntnTipoDocumento.Cheque) Then
            resultado = Reglas(ntnTipoDocumento.Cheque).Any(Function(x) x(documento))
        ElseIf documento.TipoDeDocumento >= ntnTipoDocumento.CodigoBarras And documento.TipoDeDocumento <= ntnTipoDocumento.TipoCodigoBarrasDesconocido Then
            resultado = Reglas(ntnTipoDocumento.CodigoBarras).Any(Function(x) x(documento))
        ElseIf (documento.TipoDeDocumento = Core.ntnTipoDocumento.DesconocidoPorEvaluar) Then
            ' Unclassified documents always go to manual review, and no rule list is consulted.
            resultado = True
        Else
            ' Any type not matched above, including new enum values, is evaluated with the
            ' identity-document rules.
            resultado = Reglas(ntnTipoDocumento.DocumentoIdentidad).Any(Function(x) x(documento))
        End If
        Return resultado
    End Function

    ''' <summary>
    ''' Determina si un documento de identidad no es dudoso de ser una identidad no válida.
    ''' </summary>
    ''' <param name="documento">El documento sobre el que se va a determinar su carácter dudoso.
    ''' El tipo de documento debe estar definido y ser coherente con resto de parámetros.</param>
    ''' <returns>False si debe ser verificado manualmente</returns>
    ''' <remarks>Debe elegirse adecuadamente el subtipo, de lo contrario el sistema puede lanzar
    ''' errores de cast (por ejemplo un TipoDocumento de tipo CodigoBarras se espera que venga en documento como un DigiIdentidad.Core.Clases.IntnDocumentoIdentidadCodigoBarras)</remarks>
    Public Function NoEsDudoso(ByVal documento As Core.IntnDocumentoIdentidad) As Boolean
        ' This is the exact negation of EsDudoso, so True means no manual review is needed.
        Return Not EsDudoso(documento)
    End Function

#End Region

#Region "Métodos Privados"

    ''' <summary>
    ''' Carga las reglas para la evaluación de dudoso.
    ''' </summary>
    ''' <remarks>Cada Func(of) devuelve True si el documento debe ser admitido como dudoso.</remarks>
    Private Sub CargarReglas()
        ' Rules run in this order. ResultadoAcuseRecibo, CodigoBarras and FechaResultado are each
        ' checked for Nothing before a later rule reads their members.
        ReglasDudosoAcuseRecibo.Add(Function(f) IsNothing(f))
        ReglasDudosoAcuseRecibo.Add(Function(f) IsNothing(f.ResultadoAcuseRecibo))
        ReglasDudosoAcuseRecibo.Add(Function(f)
                                        If Not f.ResultadoAcuseRecibo.OmrOk Then
                                            SimpleLog.Log(String.Format("{0} El OMR no ha conseguido evaluar el resultado: {1}", f.RutaImagenAnverso, f.ResultadoAcuseRecibo.LastErrorMessage), False)
                                            Return True
                                        End If
                                        Return False
                                    End Function)
        ReglasDudosoAcuseRecibo.Add(Function(f)
                                        ' This check guards the next rule, which reads
                                        ' CodigoBarras.Valor. It logs nothing.
                                        If IsNothing(f.ResultadoAcuseRecibo.CodigoBarras) Then
                                            Return True
                                        End If
                                        Return False
                                    End Function)
        ReglasDudosoAcuseRecibo.Add(Function(f)
                                        If String.IsNullOrEmpty(f.ResultadoAcuseRecibo.CodigoBarras.Valor) Then
                                            SimpleLog.Log(String.Format("{0} No se ha detectado el código de barras", f.RutaImagenAnverso), False)
                                            Return True
                                        End If
                                        Return False
                                    End Function)
        ReglasDudosoAcuseRecibo.Add(Function(f)
                                        'Rechazamos todos los documentos cuyo código de barras no es de confianza
                                        If f.ResultadoAcuseRecibo.CodigoBarras.IndiceConfianza < 100 Then
                                            SimpleLog.Log(String.Format("{0} El código de barras no es fiable", f.RutaImagenAnverso), False)
                                            Return True
                                        End If
                                        Return False
                                    End Function)
        ReglasDudosoAcuseRecibo.Add(Function(f)
                                        ' Casillas.Resultado is read after the ValidarAcuseRecibo
                                        ' call in EsDudoso.
                                        If f.ResultadoAcuseRecibo.Casillas.Resultado = CasillaTypeEnum.No_definida Then
                                            SimpleLog.Log(String.Format("{0} El OMR no ha conseguido evaluar el resultado: {1}", f.RutaImagenAnverso, f.ResultadoAcuseRecibo.LastErrorMessage), False)
                                            Return True
                                        End If
                                        Return False
                                    End Function)
        ReglasDudosoAcuseRecibo.Add(Function(f)
                                        'Comprobamos si se ha extraído la fecha
                                        If IsNothing(f.ResultadoAcuseRecibo.FechaResultado) Then
                                            SimpleLog.Log(String.Format("{0} No se ha extraído la fecha", f.RutaImagenAnverso), False)
                                            Return True
                                        End If
                                        Return False
                                    End Function)
        ReglasDudosoAcuseRecibo.Add(Function(f)
                                        'Comprobamos si la fecha se ha extraído correctament
                                        Dim fechaRequerimiento As Date = Date.Today
                                        ' Days elapsed since the extracted date. A future date
                                        ' gives a negative value and passes.
                                        Dim diferencia As TimeSpan = fechaRequerimiento.Subtract(f.ResultadoAcuseRecibo.FechaResultado.Value)
                                        ' With Integer.MaxValue as the limit, no real date is
                                        ' rejected for age, so requests from earlier years are
                                        ' accepted.
                                        If diferencia.TotalDays > Integer.MaxValue Then
                                            'Se ha cambiado la validación de fechas, ya que no es problema tener requerimientos de años anteriores
                                            SimpleLog.Log(String.Format(
                                                "{0} La fecha es demasiado antigua. Han pasado {1} días y el límite son {2}",
                                                f.RutaImagenAnverso, diferencia.TotalDays, Integer.MaxValue), False)
                                            Return True
                                        End If
                                        Return False
                                    End Function)

        ReglasDudosoDocumentoIdentidad.Add(Function(f) IsNothing(f))
        ReglasDudosoDocumentoIdentidad.Add(Function(f) String.IsNullOrEmpty(f.NumeroDocumento))
        ' Confidence of 90 or more passes; 89 is sent to review.
        ReglasDudosoDocumentoIdentidad.Add(Function(f) f.NumeroDocumentoConfianza < 90)

        ReglasDudosoCheque.Add(Function(f) IsNothing(f))
        ReglasDudosoCheque.Add(Function(f)
                                   Try
                                       ' Typed as Object so that ResultadoCheque and
                                       ' GlobalConfidence are resolved at run time, because the
                                       ' interface type does not declare them.
                                       Dim documentoCheque As Object = f
                                       If IsNothing(documentoCheque) Then
                                           Return False
                                       End If
                                       Dim resultado As Object = documentoCheque.ResultadoCheque
                                       If IsNothing(resultado) Then
                                           Return False
                                       End If
                                       ' GlobalConfidence is converted to Decimal; 97 or more
                                       ' passes, and for example 96.9 is sent to review.
                                       Return CDec(resultado.GlobalConfidence) < 97
                                   Catch ex As Exception
                                       ' Any failure in the late-bound access or the conversion
                                       ' marks the cheque as doubtful.
                                       Return True
                                   End Try
                               End Function)

        ' This is the only barcode rule and always returns True, so every barcode document goes to
        ' manual review.
        ReglasDudosoCodigoBarras.Add(Function(f) True)

    End Sub
#End Region

End Class

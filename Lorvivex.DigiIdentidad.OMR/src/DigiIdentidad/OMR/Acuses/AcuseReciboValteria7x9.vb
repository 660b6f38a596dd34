Namespace DigiIdentidad.OMR.Acuses

''' <summary>
''' Map del acuse de recibo anterior al 8x8: 7 casillas en la columna izquierda (primera visita) y
''' 9 en la derecha (segunda visita, más entregado y no entregado en oficina), con los códigos de
''' barras de siempre. Las reglas son las del acuse general.
''' </summary>
Public Class AcuseReciboValteria7x9
    Inherits AcuseRecibo

    Sub New()
        Id = "Valteria7x9"
        Name = "Valteria 7x9"
        RequiereRealzadoAdicional = False

        With Casillas
            .NumCasillasColumnaIzqda = 7                  'Columna izquierda: 7 casillas
            .NumCasillasColumnaDcha = 9                   'Columna derecha: 9 casillas
            .ToleranciaAlineacionVertical_mm = 0.75
            .ToleranciaAlineacionHorizontal_mm = 0.75
            .AnchuraMinimaCasilla_mm = 2.2                'Ancho mínimo de una casilla
            .AnchuraMaximaCasilla_mm = 2.7                'Ancho máximo de una casilla

            .AlturaMinimaCasilla_mm = 3.4                 'Alto mínimo de una casilla
            .AlturaMaximaCasilla_mm = 3.9                 'Alto máximo de una casilla

            .Umbral_Dudosos = 0.1                         'Por debajo = CASILLA PODRIA ESTAR DUDOSA
            .Umbral_Marcados = 0.15                       'Por encima, CASILLA SEGURO MARCADA

            .Filas.Add(New Fila(1, CasillaTypeEnum.EntregadoDomicilio, CasillaTypeEnum.EntregadoDomicilio, Me))
            .Filas.Add(New Fila(2, CasillaTypeEnum.DireccionIncorrecta, CasillaTypeEnum.DireccionIncorrecta, Me))
            .Filas.Add(New Fila(3, CasillaTypeEnum.AusenteReparto1, CasillaTypeEnum.AusenteReparto2, Me))
            .Filas.Add(New Fila(4, CasillaTypeEnum.Desconocido, CasillaTypeEnum.Desconocido, Me))
            .Filas.Add(New Fila(5, CasillaTypeEnum.Fallecido, CasillaTypeEnum.Fallecido, Me))
            .Filas.Add(New Fila(6, CasillaTypeEnum.Rehusado, CasillaTypeEnum.Rehusado, Me))
            .Filas.Add(New Fila(7, CasillaTypeEnum.NoSeHaceCargo1, CasillaTypeEnum.NoSeHaceCargo2, Me))
            'Filas 8 y 9 sólo en la columna derecha
            .Filas.Add(New Fila(8, CasillaTypeEnum.No_definida, CasillaTypeEnum.EntregadoEnLista, Me))
            .Filas.Add(New Fila(9, CasillaTypeEnum.No_definida, CasillaTypeEnum.NoEntregadoEnLista, Me))
        End With

        With CodigoBarras
            .DebajoDeCasillas = False
            .TiposEsperados.Clear()
            .TiposEsperados.AddRange({GdPicture9.Barcode1DReaderType.Barcode1DReaderCode128, GdPicture9.Barcode1DReaderType.Barcode1DReaderUPCA})

            .Localizacion = New LocalizacionOffsetCasilla With {
                .DesplazamientoHorizontalCodigoBarras_mm = -105,
                .DesplazamientoVerticalCodigoBarras_mm = 0,
                .AnchuraCodigoBarras_mm = 50,
                .AlturaCodigoBarras_mm = 5,
                .BuscarMinimoBlobContenedor = True}
        End With

    End Sub

End Class
End Namespace

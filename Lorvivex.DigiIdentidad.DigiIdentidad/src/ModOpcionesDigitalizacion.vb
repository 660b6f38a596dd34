' Thin read-only accessors over the OpcionesDigitalizacion settings, letting scanning code read
' single-side mode, progress and configuration window display, and flatbed delay in one place.
Imports Lorvivex.DigiIdentidad.Core

Public Module ModOpcionesDigitalizacion
    Public Function EscanerObtenerUnaSolaCara() As Boolean
        Return OpcionesDigitalizacion.Default.DigitalizacionUnaCara
    End Function

    Public Function EscanerMostrarProgreso() As Boolean
        Return OpcionesDigitalizacion.Default.MostrarVentanaProgresoEscaner
    End Function

    Public Function EscanerMostrarConfiguracion() As Boolean
        Return OpcionesDigitalizacion.Default.MostrarVentanConfiguracionEscaner
    End Function

    Public Function EscanerRetardoDigitalizar() As Integer
        Return OpcionesDigitalizacion.Default.RetardoCamaPlana
    End Function
End Module

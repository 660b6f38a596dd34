Namespace DigiIdentidad.OMR.Acuses
''' <summary>
''' Datos que el usuario indica antes de escanear un lote de acuses: sede, notificador y fechas.
''' Se copian a cada AcuseRecibo leído (Sede, Notificador, FechaResultado, FechaEscaneo).
''' </summary>
Public Class AcuseReciboInfo
    Public Property Sede As String
    Public Property Notificador As String
    Public Property FechaNotificacion As Date?
    Public Property FechaEscaneo As Date?
End Class
End Namespace

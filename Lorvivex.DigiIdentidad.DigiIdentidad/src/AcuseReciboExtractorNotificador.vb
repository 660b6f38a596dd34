' Picks a document's notifier from the name of the folder that holds its front image. The folder
' is accepted only when it appears among the notifiers loaded for the document's sede. The sede is
' found by the injected extractor, and an empty string means no notifier.
Imports System.IO
Imports Lorvivex.DigiIdentidad.Core

Public Class AcuseReciboExtractorNotificador
    Private _extractorSede As AcuseReciboExtractorSede
    Private _cargadorNotificadores As AcuseReciboCargadorDeNotificadores
    Public Sub New(extractorSede As AcuseReciboExtractorSede, cargadorNotificadores As AcuseReciboCargadorDeNotificadores)
        Me._extractorSede = extractorSede
        Me._cargadorNotificadores = cargadorNotificadores
    End Sub

    Public Function Extraer(item As IntnDocumentoIdentidad) As String
        If IsNothing(item) Then
            Return String.Empty
        End If
        Dim directorio = System.IO.Path.GetDirectoryName(item.RutaImagenAnverso)
        Dim sede = Me._extractorSede.ExtraerSede(item)
        ' Without a sede there is no list of notifiers to check against.
        If String.IsNullOrEmpty(sede) Then
            Return String.Empty
        End If
        Dim notificadores = Me._cargadorNotificadores.CargarNotificadoresPorNombreSede(sede)
        ' GetFileName on a directory path gives its last folder, e.g. C:\scan\NotifA\img.jpg gives
        ' the directory C:\scan\NotifA and the notifier NotifA.
        Dim notificador = IO.Path.GetFileName(directorio)
        If Not notificadores.Contains(notificador) Then
            Return String.Empty
        Else
            Return notificador
        End If
    End Function
End Class

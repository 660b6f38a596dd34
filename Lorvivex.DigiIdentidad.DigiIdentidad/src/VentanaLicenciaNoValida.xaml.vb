Imports System.Windows

Public Class VentanaLicenciaNoValida
    Public Sub New(mensaje As String)

        ' La llamada a InitializeComponent() es exigida por el Diseñador.
        InitializeComponent()

        ' Must follow InitializeComponent. The message is shown unchanged, and Nothing leaves the
        ' label empty.
        lblMensajeSistemaLicencias.Content = mensaje
        ' Agregue cualquier inicialización después de la llamada a InitializeComponent().

    End Sub

    Private Sub Aceptar_Click(sender As System.Object, e As System.Windows.RoutedEventArgs)
        Me.Close()
    End Sub


End Class

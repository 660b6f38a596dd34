Imports System.Windows

Public Class VentanaAvisoLicencia
    Public Sub New(LicenseType As String, days As Integer)

        ' La llamada a InitializeComponent() es exigida por el Diseñador.
        InitializeComponent()

        ' Must follow InitializeComponent. For example, "prueba" gives "Está utilizando una
        ' licencia prueba."
        lblType.Content = lblType.Content.ToString.Replace("{0}", LicenseType)

        ' Me is required because VB treats Days and days as the same name.
        Me.Days.Content = days

        ' Agregue cualquier inicialización después de la llamada a InitializeComponent().

    End Sub

    Private Sub Aceptar_Click(sender As System.Object, e As System.Windows.RoutedEventArgs)
        Me.Close()
    End Sub


    
End Class

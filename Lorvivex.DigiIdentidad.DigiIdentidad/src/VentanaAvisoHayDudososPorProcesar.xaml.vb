' Notice window whose accept button handler simply closes the window.
Imports System.Windows

Public Class VentanaAvisoHayDudososPorProcesar
    Private Sub BtnAceptar_Click(sender As System.Object, e As System.Windows.RoutedEventArgs)
        Me.Close()
    End Sub
End Class

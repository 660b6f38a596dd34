' Asks a yes/no question with a "don't show again" box preset by the caller; Yes sets DialogResult
' True and No sets False, which closes the window when shown with ShowDialog.
Imports System.Windows

Public Class MsgBoxPreguntaConCheckNoVolverAMostrar

    Public Sub New(pregunta As String, titulo As String, noVolverAMostrarChequeado As Boolean)
        InitializeComponent()
        txtTextoPregunta.Text = pregunta
        Me.Title = titulo
        chkNoVolverAMostrar.IsChecked = noVolverAMostrarChequeado
    End Sub

    Private Sub No_Click(sender As Object, e As RoutedEventArgs) Handles No.Click
        Me.DialogResult = False
    End Sub

    Private Sub Si_Click(sender As Object, e As RoutedEventArgs) Handles Si.Click
        Me.DialogResult = True
    End Sub

End Class

' A WPF window asks for an entry date and, unless its issue-date panel is collapsed, an issue
' date. Callers may preset either date or collapse the panel before showing it. After the window
' closes, they read the chosen dates and HaCancelado.
Imports System.Windows
Imports System.Windows.Input
Imports System.Windows.Controls

Public Class PedirFecha
    Public Property ValorSeleccionado As Date?
    Public Property FechaExpedición As Date?
    Public Property HaCancelado As Boolean
    Public Property NOPedirFechaExpedicion As Boolean

    Public Sub New()
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Fecha.SelectedDate = Date.Today
    End Sub

    Public Sub SetFechaExp(Fecha As Date)
        FechaExpedicion.SelectedDate = Fecha
    End Sub

    Public Sub SetFechaEntrada(Fecha As Date)
        Me.Fecha.SelectedDate = Fecha
    End Sub

    Public Sub ColapsarFechaExpedicion()
        PanelFechaExpedicion.Visibility = Windows.Visibility.Collapsed
        ' Shrinks the window by the collapsed panel's space, so calling this twice shrinks it
        ' twice.
        Me.Height -= 150
        NOPedirFechaExpedicion = True
    End Sub

    Private Sub BtnAceptar_Click(sender As Object, e As RoutedEventArgs)
        Try
            ' Accept closes the window only when an entry date is set and either the panel was
            ' collapsed or an issue date is set. Otherwise, or on any exception, the window stays
            ' open.
            If Not IsNothing(Me.Fecha.SelectedDate) AndAlso (Me.NOPedirFechaExpedicion = True Or Not IsNothing(Me.FechaExpedicion.SelectedDate)) Then
                ValorSeleccionado = Me.Fecha.SelectedDate
                ' When the panel is collapsed, this still copies whatever the hidden picker holds,
                ' such as a preset date.
                FechaExpedición = Me.FechaExpedicion.SelectedDate
                HaCancelado = False
                Me.Close()
            End If
        Catch
        End Try

    End Sub


    Private Sub BtnCancelar_Click(sender As Object, e As RoutedEventArgs)
        ValorSeleccionado = Nothing
        FechaExpedición = Nothing
        ' Both results are cleared so callers see Nothing together with HaCancelado True.
        HaCancelado = True
        Me.Close()
    End Sub

    Private Sub StackPanel_MouseLeftButtonDown(sender As Object, e As Input.MouseButtonEventArgs)
        Me.DragMove()
    End Sub

    Private Sub StackPanel_MouseEnter(sender As Object, e As Input.MouseEventArgs)
        Me.Cursor = Cursors.SizeAll
    End Sub

    Private Sub StackPanel_MouseLeave(sender As Object, e As Input.MouseEventArgs)
        Me.Cursor = Cursors.Arrow
    End Sub
End Class

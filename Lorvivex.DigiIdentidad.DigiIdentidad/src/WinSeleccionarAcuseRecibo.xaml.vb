' A modal picker for one AcuseRecibo from a given list. The caller reads ValorSeleccionado after
' the window closes: Aceptar stores the list's selected item there, and Cancelar stores Nothing.
' The two-argument constructor preselects an item by Id, and Window_Loaded scrolls to that item
' and focuses it. The top StackPanel handlers let the user drag the window.
Imports System.Windows.Controls
Imports System.Windows.Input
Imports Lorvivex.DigiIdentidad.OMR.Acuses

Public Class WinSeleccionarAcuseRecibo

    Private _ValorSeleccionado As AcuseRecibo
    Public Property ValorSeleccionado() As AcuseRecibo
        Get
            Return Me._ValorSeleccionado
        End Get
        Set(ByVal value As AcuseRecibo)
            Me._ValorSeleccionado = value
        End Set
    End Property


    Public Sub New(ByVal items As List(Of AcuseRecibo))
        MyBase.New()

        Me.DataContext = items

        Me.InitializeComponent()

        Me.lstItems.ItemsSource = items

    End Sub

    ''' <summary>
    ''' selectedItem must not be Nothing, because its Id is read for every item. If several items
    ''' share that Id, the last one stays selected.
    ''' </summary>
    Public Sub New(ByVal items As List(Of AcuseRecibo), ByVal selectedItem As AcuseRecibo)
        MyClass.New(items)

        Me.lstItems.UpdateLayout()

        For Each item In lstItems.Items
            If DirectCast(item, AcuseRecibo).Id = selectedItem.Id Then lstItems.SelectedItem = item

        Next
      
    End Sub

    Private Sub BtnAceptar_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        Try
            ' If nothing is selected, this stores Nothing, the same result as Cancelar.
            Me.ValorSeleccionado = DirectCast(Me.lstItems.SelectedItem, AcuseRecibo)
            Me.Close()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub BtnCancelar_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        Me.ValorSeleccionado = Nothing
        Me.Close()
    End Sub

    Private Sub StackPanel_MouseLeftButtonDown(ByVal sender As System.Object, ByVal e As System.Windows.Input.MouseButtonEventArgs)
        Me.DragMove()
    End Sub

    Private Sub StackPanel_MouseEnter(ByVal sender As System.Object, ByVal e As System.Windows.Input.MouseEventArgs)
        Me.Cursor = Cursors.SizeAll
    End Sub

    Private Sub StackPanel_MouseLeave(ByVal sender As System.Object, ByVal e As System.Windows.Input.MouseEventArgs)
        Me.Cursor = Cursors.Arrow
    End Sub

    Private Sub Window_Loaded(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        If Not IsNothing(Me.lstItems.SelectedItem) Then
            Me.lstItems.UpdateLayout()
            Me.lstItems.ScrollIntoView(Me.lstItems.SelectedItem)
            ' The container can be Nothing when the list has not generated one for the item, so
            ' focus is set only when it exists.
            Dim item As ListViewItem = Me.lstItems.ItemContainerGenerator.ContainerFromItem(Me.lstItems.SelectedItem)
            If Not IsNothing(item) Then
                item.Focus()
            End If
        End If
    End Sub


End Class

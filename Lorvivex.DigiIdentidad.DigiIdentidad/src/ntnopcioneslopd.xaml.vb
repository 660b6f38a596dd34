' Edits a configuration held by LopdViewModel. The constructor and the cancel button read the
' stored settings into two checkboxes, and the element container is shown only when the feature is
' enabled. The checkbox handlers copy each change into the shared _config object and keep the
' container's visibility in step with it. Save copies the checkbox states back, passes the object
' to the view model and returns False if anything throws.
Imports System.Windows
Imports System.Windows.Controls

''' <summary>
''' Lógica de interacción para ntnOpcionesLopd.xaml
''' </summary>
Public Class ntnOpcionesLopd
    Inherits System.Windows.Controls.UserControl

    Private _lopd As LopdViewModel
    ''' <summary>
    ''' Shared by loadView, Save and the checkbox handlers, which write to it without a null check.
    ''' </summary>
    Private _config As ConfiguracionLOPD

    Public Sub New()
        ' Llamada necesaria para el diseñador.
        InitializeComponent()
        ' Agregue cualquier inicialización después de la llamada a InitializeComponent().
        _lopd = New LopdViewModel
        loadView()

    End Sub

    Private Sub loadView()
        _config = _lopd.LeerConfiguracion
        ' When nothing is stored, a disabled default is created so the handlers always have an
        ' object to update.
        If IsNothing(_config) Then
            _config = New ConfiguracionLOPD
            _config.Activado = False
            _config.PreVisualizarImpresion = False
            activadoChk.IsChecked = False
            previsualizarChk.IsChecked = False
            ElementsContainer.Visibility = Windows.Visibility.Collapsed
        Else
            activadoChk.IsChecked = _config.Activado
            previsualizarChk.IsChecked = _config.PreVisualizarImpresion
            If _config.Activado Then
                ElementsContainer.Visibility = Windows.Visibility.Visible
            Else
                ElementsContainer.Visibility = Windows.Visibility.Collapsed
            End If

        End If
    End Sub

    Public Function Save() As Boolean
        Try
            If IsNothing(_config) Then
                _config = New ConfiguracionLOPD
            End If
            ' IsChecked is nullable. An indeterminate checkbox makes .Value throw, and the Catch
            ' turns that into a False result.
            _config.Activado = activadoChk.IsChecked.Value
            _config.PreVisualizarImpresion = previsualizarChk.IsChecked.Value

            _lopd.GuardarConfig(_config)

        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function

    Private Sub BtnCancelCambios_Click(sender As Object, e As RoutedEventArgs)
        ' Discards unsaved edits by rereading the stored configuration and replacing _config.
        loadView()
    End Sub

    Private Sub EditarDocumentoBtn_Click(sender As Object, e As RoutedEventArgs)
        _lopd.EditarPlantilla()
    End Sub

    Private Sub MostrarDocumentoBtn_Click(sender As Object, e As RoutedEventArgs)
        _lopd.AbrirDocumentoMuestra()
    End Sub

    Private Sub ImprimirDocumentoBtn_Click(sender As Object, e As RoutedEventArgs)
        _lopd.ImprimirMuestra()
    End Sub

    Private Sub ActivadoChk_Checked(sender As Object, e As RoutedEventArgs)
        _config.Activado = True
        ElementsContainer.Visibility = Windows.Visibility.Visible
    End Sub

    Private Sub ActivadoChk_Unchecked(sender As Object, e As RoutedEventArgs)
        _config.Activado = False
        ElementsContainer.Visibility = Windows.Visibility.Collapsed
    End Sub

    Private Sub PrevisualizarChk_Checked(sender As Object, e As RoutedEventArgs)
        _config.PreVisualizarImpresion = True
    End Sub

    Private Sub PrevisualizarChk_Unchecked(sender As Object, e As RoutedEventArgs)
        _config.PreVisualizarImpresion = False
    End Sub
End Class

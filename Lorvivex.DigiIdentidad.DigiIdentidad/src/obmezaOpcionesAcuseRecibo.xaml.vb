' WPF options panel for acknowledgement-of-receipt settings. The constructor checks read
' permission, loads the stored configuration, fills the model combo and binds the configuration as
' DataContext. It then reuses the checkbox handler and CoordinarCombo to set the initial panel
' visibility and default model. Save writes the bound configuration back through the same
' controller.
Imports System.Windows
Imports System.Windows.Controls

Imports Lorvivex.DigiIdentidad.Core
Imports Lorvivex.DigiIdentidad.OMR.Acuses

Partial Public Class obmezaOpcionesAcuseRecibo
    ''' <summary>
    ''' Loaded by the controller and used both as the DataContext and as the object Save persists.
    ''' </summary>
    Public Property CurrentConfig As AcuseReciboConfigVM
    Private Property AcuseReciboController As ConfiguracionDigiIdentidadAcuseRecibo = New ConfiguracionDigiIdentidadAcuseRecibo()
    Private Property ComboValues As List(Of AcuseRecibo)
    Private Property Permiso As Boolean = False

    Public Sub New()

        Dim config As New Config
        ' Read before InitializeComponent, but only acted on afterwards, once the named controls
        ' exist.
        Permiso = config.ComprobarPermisoLecturaAcusesDeRecibo()

        InitializeComponent()

        If (Not Permiso) Then
            InhabilitarPanel()
        Else
            TextBlockEnEsteMomentoNoTengoLicencia.Visibility = Visibility.Collapsed
            TextBlockEnEsteMomentoTengoLicencia.Visibility = Visibility.Visible
        End If

        CurrentConfig = AcuseReciboController.Load()
        ' Must run before CoordinarCombo, which reads ComboValues.
        LoadCombo()

        Me.DataContext = CurrentConfig


        ' Called directly with no sender so the panel visibility matches the checkbox state on
        ' first display.
        AcuseReciboActivado_Checked(Nothing, Nothing)
        CoordinarCombo()
    End Sub


    Private Sub AcuseReciboActivado_Checked(sender As Object, e As Windows.RoutedEventArgs)

        If AcuseReciboActivado.IsChecked Then
            ' comprobamos que NO esté activado el modo Escan Identidad,
            ' en cuyo caso salimos sin activar
            Dim estadoEscanIdent As New EstadoEscanIdentidad()
            ' The two modes are exclusive, so activation is undone here rather than saved.
            If estadoEscanIdent.EstaActivado() Then
                MsgBox("Para activar el modo Acuse de recibos debe desactivar previamente el modo Nexo Escan Identidad",
                       MsgBoxStyle.Exclamation, "No se puede activar el modo Acuse de recibos")
                AcuseReciboActivado.IsChecked = False
                Return
            End If


            panelOpciones.Visibility = Visibility.Visible
            CoordinarCombo()
        Else
            ' Hidden keeps the panel's layout space, unlike the Collapsed used when permission is
            ' missing.
            panelOpciones.Visibility = Visibility.Hidden
        End If

    End Sub

    ''' <summary>
    ''' Any exception from the controller is swallowed, so the caller only learns success or
    ''' failure.
    ''' </summary>
    Public Function Save() As Boolean
        Try
            AcuseReciboController.Save(CurrentConfig)
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function


    Private Sub LoadCombo()
        Dim ombAcuse As New Lorvivex.DigiIdentidad.OMR.Acuses.OMR
        ComboValues = ombAcuse.LoadModels()
        TipoAcusePredefinido.ItemsSource = ComboValues
    End Sub

    Private Sub CoordinarCombo()
        ' With no model selected, picks the first loaded one; an empty list leaves the selection
        ' empty.
        If String.IsNullOrEmpty(CStr(TipoAcusePredefinido.SelectedValue)) Then
            TipoAcusePredefinido.SelectedItem = ComboValues.FirstOrDefault()
        End If
    End Sub

    Private Sub InhabilitarPanel()
        TextBlockEnEsteMomentoNoTengoLicencia.Visibility = Visibility.Visible
        TextBlockEnEsteMomentoTengoLicencia.Visibility = Visibility.Collapsed

        WrapOpciones.Visibility = Visibility.Collapsed
        panelOpciones.Visibility = Visibility.Collapsed
        AcuseReciboActivado.IsChecked = False
        AcuseReciboActivado.Visibility = Visibility.Collapsed

    End Sub

End Class

' Code-behind for a WPF settings panel where the user picks folders for unprocessed images,
' processed images, XML and CSV through a Windows Forms folder dialog. An unprocessed-image path
' is pushed to the text box, a custom configuration key under "Integracion_DigiIdentidad" and the
' OpcionesCarpetas default settings. It also goes to basConf when EstadoEscanIdentidad reports
' activation. txtImgSinProc_TextChanged keeps the key and setting in step with the box whenever
' its text changes, including changes made by the other handlers. On load, the XML panel is hidden
' and its path tied to the processed-image path when any of three integrations is active.
Imports System.Windows.Forms
Imports System.IO
Imports Lorvivex.DigiIdentidad.Core.Configuracion
Imports Lorvivex.DigiIdentidad.Integracion

''' <summary>
''' Lógica de interacción para ntnOpcionesCarpetas.xaml
''' </summary>
Partial Public Class ntnOpcionesCarpetas
    Public Sub New()
        InitializeComponent()

        ' Any exception while checking activation or reading basConf is swallowed, so both boxes
        ' keep whatever text they had.
        Try
            If (New EstadoEscanIdentidad().EstaActivado()) Then
                txtImgProc.Text = basConf.ConfEN.Carpetas.DocUni.Identidad
                txtImgSinProc.Text = basConf.ConfEN.Carpetas.DocUni.IdentidadSinProcesar
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub CancelarCambios_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
        ' Answering No leaves everything untouched; only Yes goes on to the restore.
        If MsgBox(Lorvivex.DigiIdentidad.Localization.LocalizeResources.GetString(Lorvivex.DigiIdentidad.Localization.ResourceKeys.ntnOpcionesCarpetasCodeBehind_CancelarCambiosClick_MsgBoxEstaUsted) + vbCr +
                  Lorvivex.DigiIdentidad.Localization.LocalizeResources.GetString(Lorvivex.DigiIdentidad.Localization.ResourceKeys.ntnOpcionesCarpetasCodeBehind_CancelarCambiosClick_MsgBoxSeRestableceran), MsgBoxStyle.Question Or MsgBoxStyle.YesNo,
                  Lorvivex.DigiIdentidad.Localization.LocalizeResources.GetString(Lorvivex.DigiIdentidad.Localization.ResourceKeys.ntnOpcionesCarpetasCodeBehind_CancelarCambiosClick_MsgBoxSeDeseaContinuar)) = MsgBoxResult.No Then Exit Sub
        ' Reload brings back the stored settings, then the reloaded unprocessed path is copied
        ' into the custom key and the box; the processed-image box is not restored here.
        OpcionesCarpetas.Default.Reload()
        Configuracion.CambiarClavePersonalizada("Integracion_DigiIdentidad", "RutaCarpetaSinProcesarIntegracionDigiIdentidad", OpcionesCarpetas.Default.PathImagenesSinProcesar)
        txtImgSinProc.Text = OpcionesCarpetas.Default.PathImagenesSinProcesar
    End Sub

    Private Sub btnSelImgSinProc_Click(sender As Object, e As System.Windows.RoutedEventArgs)
        ' If the dialog is cancelled, the current text comes back unchanged, and the key and
        ' setting are still rewritten with that same value.
        txtImgSinProc.Text = ObtenerCarpetaSeleccionada(txtImgSinProc.Text)
        Configuracion.CambiarClavePersonalizada("Integracion_DigiIdentidad",
                                  "RutaCarpetaSinProcesarIntegracionDigiIdentidad", txtImgSinProc.Text)
        OpcionesCarpetas.Default.PathImagenesSinProcesar = txtImgSinProc.Text
        ' Exceptions from the activation check here reach the caller, whereas the processed-image
        ' handler catches them.
        If (New EstadoEscanIdentidad().EstaActivado()) Then
            basConf.ConfEN.Carpetas.DocUni.IdentidadSinProcesar = txtImgSinProc.Text
        End If
    End Sub

    Private Sub btnSelImgProc_Click(sender As Object, e As System.Windows.RoutedEventArgs)
        ' The processed path goes only to basConf, and only when activated; it is not written to
        ' OpcionesCarpetas here.
        txtImgProc.Text = ObtenerCarpetaSeleccionada(txtImgProc.Text)
        Try
            If (New EstadoEscanIdentidad().EstaActivado()) Then
                basConf.ConfEN.Carpetas.DocUni.Identidad = txtImgProc.Text
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Returns strOrigen unless the user confirms the dialog, so "C:\Scan" followed by Cancel
    ''' returns "C:\Scan"; a null or empty origin leaves the dialog's own starting folder.
    ''' </summary>
    Public Function ObtenerCarpetaSeleccionada(ByVal strOrigen As String) As String
        Dim strCarpeta As String = strOrigen
        Dim fldDialogo As New FolderBrowserDialog
        If Not String.IsNullOrEmpty(strCarpeta) Then fldDialogo.SelectedPath = strCarpeta
        If fldDialogo.ShowDialog() = DialogResult.OK Then
            strCarpeta = fldDialogo.SelectedPath
        End If
        Return strCarpeta
    End Function

    Private Sub btnXML_Click(sender As Object, e As System.Windows.RoutedEventArgs)
        ' XML and CSV choices only update their boxes; nothing in this class persists them.
        txtXML.Text = ObtenerCarpetaSeleccionada(txtXML.Text)
    End Sub

    Private Sub btnCSV_Click(sender As Object, e As System.Windows.RoutedEventArgs)
        txtCSV.Text = ObtenerCarpetaSeleccionada(txtCSV.Text)
    End Sub

    Private Sub btnCancelCambios_MouseEnter(sender As Object, e As System.Windows.Input.MouseEventArgs)
        ' Hidden keeps the label's layout space, so showing it on hover does not shift the panel.
        lblCancelarCambios.Visibility = Windows.Visibility.Visible
    End Sub

    Private Sub btnCancelCambios_MouseLeave(sender As Object, e As System.Windows.Input.MouseEventArgs)
        lblCancelarCambios.Visibility = Windows.Visibility.Hidden
    End Sub

    Private Sub ntnOpcionesCarpetas_Loaded(sender As Object, e As System.Windows.RoutedEventArgs) Handles Me.Loaded
        ' Assigning the text fires txtImgSinProc_TextChanged, which syncs the key and the setting.
        txtImgSinProc.Text = ModOpcionesCarpetas.RutaCarpetasImagenesSinProcesar(True)
        If New EstadoEscanIdentidad().EstaActivado() OrElse FactoriaRepositorio.IntegracionNexoLorvivexActivada() OrElse FactoriaRepositorio.IntegracionEscanIdentidadActivada() Then
            ' With any integration active, XML output follows the processed-image folder and the
            ' user cannot choose it.
            OpcionesCarpetas.Default.PathCarpetaXML = OpcionesCarpetas.Default.PathImagenesProcesadas
            pnlXML.Visibility = Windows.Visibility.Collapsed
        Else
            pnlXML.Visibility = Windows.Visibility.Visible
        End If
    End Sub

    Private Sub txtImgSinProc_TextChanged(sender As Object, e As System.Windows.Controls.TextChangedEventArgs)
        With txtImgSinProc
            ' Trailing separators are ignored, so "C:\Img\" and "C:\Img" count as equal and
            ' nothing is written; only a real difference triggers a write.
            If Configuracion.LeerClavePersonalizada("Integracion_DigiIdentidad", "RutaCarpetaSinProcesarIntegracionDigiIdentidad").TrimEnd(Path.DirectorySeparatorChar) <> .Text.TrimEnd(Path.DirectorySeparatorChar) Then
                Configuracion.CambiarClavePersonalizada("Integracion_DigiIdentidad", "RutaCarpetaSinProcesarIntegracionDigiIdentidad", .Text)
            End If
            If OpcionesCarpetas.Default.PathImagenesSinProcesar.TrimEnd(Path.DirectorySeparatorChar) <> .Text.TrimEnd(Path.DirectorySeparatorChar) Then
                OpcionesCarpetas.Default.PathImagenesSinProcesar = .Text
            End If
        End With
    End Sub

    Private Sub pnlTitulo_MouseLeftButtonDown(ByVal sender As Object, ByVal e As System.Windows.Input.MouseButtonEventArgs)
        ' DragMove needs the left button held down, which this MouseLeftButtonDown handler
        ' provides, so dragging the title panel moves the hosting window.
        Dim main As Windows.Window = Windows.Window.GetWindow(Me)
        main.DragMove()
    End Sub

    Private Sub pnlTitulo_MouseEnter(ByVal sender As Object, ByVal e As System.Windows.Input.MouseEventArgs)

    End Sub

    Private Sub pnlTitulo_MouseLeave(ByVal sender As Object, ByVal e As System.Windows.Input.MouseEventArgs)

    End Sub


End Class

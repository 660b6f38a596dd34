' Hosts the options pages in one panel and saves all of them when the user accepts. Each button
' handler empties PnlUserControls and puts one page from FactoriaUserControls in it; only the
' colour page is wrapped in a new ScrollViewer. GuardarOpciones first checks the scanner page and
' the colour-profile page, then starts the settings saves in the background. It then calls the
' hotel, acknowledgement and Lopd page saves in turn, stopping at the first failure.
' btnAceptar_Click reads _PaginaConErrorMostrada to choose between leaving the failed page shown
' and raising WannaClose.
Imports System.ComponentModel
Imports System.Threading.Tasks
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Input
Imports Lorvivex.DigiIdentidad.Core
Imports Lorvivex.DigiIdentidad.Core.Configuracion
Imports Lorvivex.DigiIdentidad.Localization

''' <summary>
''' Each page is reached through FactoriaUserControls rather than built here. Save failures are
''' reported back to the click handler only through _PaginaConErrorMostrada.
''' </summary>
Public Class ntnOpcionesMain
    Private Property _Previsualizando As Boolean = False
    ''' <summary>
    ''' Set to True by GuardarOpciones when a page's Save returned False and that page was put on
    ''' screen. It is reset at the start of every GuardarOpciones call, and btnAceptar_Click reads
    ''' it.
    ''' </summary>
    Private _PaginaConErrorMostrada As Boolean = False

    ''' <summary>
    ''' Raised only by btnAceptar_Click, and only when GuardarOpciones did not leave a failed page
    ''' showing.
    ''' </summary>
    Public Event WannaClose()

    Sub New()

        ' Llamada necesaria para diseñador.
        InitializeComponent()
        ' Agregue cualquier inicialización después de la llamada a InitializeComponent().
        PnlUserControls.Children.Clear()
        ' The general page is the one shown when the window opens, matching what btnGeneral_Click
        ' shows.
        PnlUserControls.Children.Add(FactoriaUserControls.GetntnOpcionesGeneral)

    End Sub

    Private Sub btnGeneral_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
        ' Every handler empties the panel before adding, so at most one page is hosted at a time.
        PnlUserControls.Children.Clear()
        PnlUserControls.Children.Add(FactoriaUserControls.GetntnOpcionesGeneral)

    End Sub

    Private Sub btnVentana_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
        PnlUserControls.Children.Clear()
        PnlUserControls.Children.Add(FactoriaUserControls.GetntnOpcionesVentana)


    End Sub

    Private Sub btnCarpetas_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
        PnlUserControls.Children.Clear()
        PnlUserControls.Children.Add(FactoriaUserControls.GetntnOpcionesCarpetas)

    End Sub

    Private Sub btnDigitalizacion_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
        ' The panel is cleared before the scanner page is touched, so TraducirOrigenJPG runs while
        ' the page is out of the panel.
        PnlUserControls.Children.Clear()
        'Traducir valor Origen: JPG
        FactoriaUserControls.GetntnOpcionesDigitalizacion.TraducirOrigenJPG()
        PnlUserControls.Children.Add(FactoriaUserControls.GetntnOpcionesDigitalizacion)

    End Sub

    Private Sub btnDiccionarios_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
        PnlUserControls.Children.Clear()
        PnlUserControls.Children.Add(FactoriaUserControls.GetntnOpcionesDiccionarios)

    End Sub

    Private Sub btnFormatoSalida_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
        PnlUserControls.Children.Clear()
        PnlUserControls.Children.Add(FactoriaUserControls.GetntnOpcionesFormatoSalida)

    End Sub

    Private Sub btnColorTerapia_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
        PnlUserControls.Children.Clear()

        ' Only the colour page gets a scroll wrapper. A new ScrollViewer is built on every click.
        Dim scroll = New ScrollViewer()
        scroll.VerticalScrollBarVisibility = ScrollBarVisibility.Auto
        scroll.HorizontalScrollBarVisibility = ScrollBarVisibility.Auto
        Dim opcionesColores = FactoriaUserControls.GetntnOpcionesColores
        ' If the colour page is still the content of an earlier wrapper, such as the ScrollViewer
        ' from a previous click, it is detached first. Clear removes that wrapper from the panel
        ' but does not empty it, and a WPF element can have only one parent.
        If Not IsNothing(opcionesColores.Parent) Then
            CType(opcionesColores.Parent, ContentControl).Content = Nothing
        End If
        ' The combo is set to the profile name held by Main.perfilesColores, so the page opens on
        ' the active profile.
        opcionesColores.cmbPerfilesColores.SelectedItem = Main.perfilesColores.NombrePerfil
        scroll.Content = opcionesColores
        PnlUserControls.Children.Add(scroll)
    End Sub


    Private Sub btnHoteles_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
        PnlUserControls.Children.Clear()
        PnlUserControls.Children.Add(FactoriaUserControls.GetntnOpcionesHoteles)

    End Sub

    Private Sub btnAcuseDeRecibos_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
        PnlUserControls.Children.Clear()
        PnlUserControls.Children.Add(FactoriaUserControls.GetntnOpcionesAcuseRecibo)

    End Sub

    Private Sub btnCMC7_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
        PnlUserControls.Children.Clear()
        PnlUserControls.Children.Add(FactoriaUserControls.GetntnOpcionesCMC7)

    End Sub


    Private Sub btnBarcode_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
        PnlUserControls.Children.Clear()
        PnlUserControls.Children.Add(FactoriaUserControls.GetntnOpcionesBarCode)

    End Sub

    ''' <summary>
    ''' Emptying the panel on close detaches the hosted page.
    ''' </summary>
    Private Sub Window_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
        PnlUserControls.Children.Clear()

    End Sub

    Public Sub GuardarOpciones()
        ' Clearing the flag first keeps a failure from an earlier attempt from blocking this one.
        _PaginaConErrorMostrada = False
        'Comprobacion del nombre del Escaner, entre el valor seleccionado en el Combo de la ventana de Opciones y el valor guardado
        'en Configuracion.
        If ntnOpcionesDigitalizacion.Inicializado Then
            ' The selected scanner is written only when it differs from the stored name. The write
            ' goes through the Configuracion of a new ntnIdentidad instance.
            If FactoriaUserControls.GetntnOpcionesDigitalizacion.cmbListaScaner.SelectedValue <> Configuracion.GetEscanerNombre Then
                Dim objNtnIdentidad As New ntnIdentidad
                objNtnIdentidad.Configuracion.EscanerNombre = FactoriaUserControls.GetntnOpcionesDigitalizacion.cmbListaScaner.SelectedValue
            End If
            If FactoriaUserControls.GetntnOpcionesDigitalizacion.chkProcesarScanSnapAutomatico.IsChecked AndAlso Not ntnOpcionesDigitalizacion.ValorProcesarScanSnapAutomaticoAnterior Then
                MsgBox(LocalizeResources.GetString(ResourceKeys.ntnOpcionesMain_GuardarOpciones_MsgBoxParaQueLa), MsgBoxStyle.Exclamation, LocalizeResources.GetString(ResourceKeys.ntnOpcionesMain_GuardarOpciones_MsgBoxAdvertencia))
            End If
            ntnOpcionesDigitalizacion.ValorProcesarScanSnapAutomaticoAnterior = FactoriaUserControls.GetntnOpcionesDigitalizacion.chkProcesarScanSnapAutomatico.IsChecked
        End If

        '*** Metodo de comprobacion de seleccion de perfil de colores ***
        If ntnOpcionesColores.Inicializado Then
            'Comprobamos si algun perfil de colores ha cambiado; si es asi se ofrece al usuario la oportunidad de cancelar la accion (y volver).
            Dim coloresPerfilSeleccionado As New NtnColores()
            Dim noHayPerfilNinguno = False 'Indica que no hay ningún perfil seleccionado o en el textbox.
            Dim perfilDeColoresHaCambiado = False
            Dim perfilNuevoSinGuardar As String = Nothing
            Dim nombrePerfilSeleccionado As String = Nothing

            'Identificamos que perfil está seleccionado.
            If FactoriaUserControls.GetntnOpcionesColores.cmbPerfilesColores.SelectedItem = FactoriaUserControls.GetntnOpcionesColores.cmbPerfilesColores.Text Then
                nombrePerfilSeleccionado = FactoriaUserControls.GetntnOpcionesColores.cmbPerfilesColores.SelectedItem
            End If

            If nombrePerfilSeleccionado Is Nothing Then
                Dim nombrePerfil As String = Nothing
                nombrePerfil = FactoriaUserControls.GetntnOpcionesColores.cmbPerfilesColores.Text
                ' An empty combo text forces the "no profile" prompt. No profile is loaded in that
                ' case.
                If String.IsNullOrEmpty(nombrePerfil) Then
                    'Perfil vacío.
                    noHayPerfilNinguno = True
                    perfilDeColoresHaCambiado = True 'Forzamos que pregunte si el usuario quiere guardar o no.
                Else
                    'Perfil personalizado.
                    If coloresPerfilSeleccionado.ExistePerfil(nombrePerfil) Then
                        'Existe perfil.
                        coloresPerfilSeleccionado.CargarPerfil(nombrePerfil, False)
                    Else
                        'No existe perfil.
                        perfilDeColoresHaCambiado = True 'Forzamos que pregunte si el usuario quiere guardar o no.
                        ' Example: "Oscuro2" is typed and does not exist, so it becomes the name
                        ' offered for saving as a new profile.
                        perfilNuevoSinGuardar = nombrePerfil
                    End If
                End If
            Else
                coloresPerfilSeleccionado.CargarPerfil(nombrePerfilSeleccionado, False)
            End If

            ' Colours are compared only when a profile was loaded. The forced cases skip the
            ' comparison because coloresPerfilSeleccionado holds no loaded profile there.
            If Not perfilDeColoresHaCambiado Then
                perfilDeColoresHaCambiado = PerfilDeColoresSeleccionadoHaCambiado(coloresPerfilSeleccionado)
            End If

            If perfilDeColoresHaCambiado Then
                If noHayPerfilNinguno Then
                    ' Yes is the default button. Answering Yes returns before any settings are
                    ' saved, and btnAceptar_Click then still closes, because the error flag stays
                    ' False.
                    If MessageBox.Show(LocalizeResources.GetString(ResourceKeys.ntnOpcionesMain_GuardarOpciones_MsgBoxNoHayNingun) & vbNewLine & vbNewLine & LocalizeResources.GetString(ResourceKeys.ntnOpcionesMain_GuardarOpciones_StringSiLosCambios) & vbNewLine & vbNewLine &
                                 LocalizeResources.GetString(ResourceKeys.ntnOpcionesMain_GuardarOpciones_DeseaCancelar),
                                 LocalizeResources.GetString(ResourceKeys.ntnOpcionesMain_GuardarOpciones_StringPerfilNo),
                                 MessageBoxButton.YesNo,
                                 MessageBoxImage.Question,
                                 MessageBoxResult.Yes) = MessageBoxResult.Yes Then

                        Return 'Se cancela la acción. El usuario decide no guardar.
                    End If
                ElseIf perfilNuevoSinGuardar IsNot Nothing Then
                    Dim nombrePerfil = perfilNuevoSinGuardar
                    ' The profile is saved only after a Yes, because AndAlso stops on No. The
                    ' combo list is refreshed only if GuardarPerfilActual returns True, so that a
                    ' new profile shows up.
                    If (MessageBox.Show(LocalizeResources.GetString(ResourceKeys.ntnOpcionesMain_GuardarOpciones_StringNoHaGuardado) & vbNewLine & vbNewLine & LocalizeResources.GetString(ResourceKeys.ntnOpcionesMain_GuardarOpciones_StringSiLosCambios) & vbNewLine & vbNewLine &
                        LocalizeResources.GetString(ResourceKeys.ntnOpcionesMain_GuardarOpciones_StringDeseaGuardar) & nombrePerfil & """?",
                        LocalizeResources.GetString(ResourceKeys.ntnOpcionesMain_GuardarOpciones_StringPerfilNo),
                        MessageBoxButton.YesNo,
                        MessageBoxImage.Question,
                        MessageBoxResult.Yes) = MessageBoxResult.Yes) AndAlso Main.perfilesColores.GuardarPerfilActual(nombrePerfil, True) Then
                        FactoriaUserControls.GetntnOpcionesColores.cmbPerfilesColores.ItemsSource = Main.perfilesColores.ObtenerListaPerfiles()
                    End If
                Else
                    ' This branch covers an existing profile whose colours differ from the current
                    ' settings. It offers to overwrite that profile under its loaded name.
                    Dim nombrePerfil = coloresPerfilSeleccionado.NombrePerfil
                    If (MessageBox.Show(LocalizeResources.GetString(ResourceKeys.ntnOpcionesMain_GuardarOpciones_StringNoHaGuardado) & vbNewLine & vbNewLine & LocalizeResources.GetString(ResourceKeys.ntnOpcionesMain_GuardarOpciones_StringSiLosCambios) & vbNewLine & vbNewLine &
                        LocalizeResources.GetString(ResourceKeys.ntnOpcionesMain_GuardarOpciones_StringDeseaGuardar) & nombrePerfil & """?",
                        LocalizeResources.GetString(ResourceKeys.ntnOpcionesMain_GuardarOpciones_StringPerfilNo),
                        MessageBoxButton.YesNo,
                        MessageBoxImage.Question,
                        MessageBoxResult.Yes) = MessageBoxResult.Yes) AndAlso Main.perfilesColores.GuardarPerfilActual(nombrePerfil, True) Then
                        FactoriaUserControls.GetntnOpcionesColores.cmbPerfilesColores.ItemsSource = Main.perfilesColores.ObtenerListaPerfiles()
                    End If
                End If
            End If
        End If



        ' The settings groups and Configuracion are saved on a background task that is not
        ' awaited. The page checks below therefore run without waiting for these writes.
        Task.Factory.StartNew(Sub()
                                  OpcionesCarpetas.Default.Save()
                                  OpcionesColores.Default.Save()
                                  OpcionesDiccionarios.Default.Save()
                                  OpcionesDigitalizacion.Default.Save()
                                  OpcionesFormatoSalida.Default.Save()
                                  OpcionesGeneral.Default.Save()
                                  OpcionesVentana.Default.Save()
                                  Configuracion.GuardarCambiosDeConfiguracion()
                              End Sub)

        ' The three page saves are checked in order: hotels, acknowledgements, Lopd. Because of
        ' ElseIf, a later Save is not called once an earlier one fails. The failing page is shown
        ' through its own click handler, which ignores sender and e.
        If Not CType(FactoriaUserControls.GetntnOpcionesHoteles, ntnOpcionesHoteles).Save Then
            Me.btnHoteles_Click(Nothing, Nothing)
            _PaginaConErrorMostrada = True
            Exit Sub
        ElseIf Not FactoriaUserControls.GetntnOpcionesAcuseRecibo.Save Then
            Me.btnAcuseDeRecibos_Click(Nothing, Nothing)
            _PaginaConErrorMostrada = True
            Exit Sub
        ElseIf Not CType(FactoriaUserControls.GetOpcionesLopd, ntnOpcionesLopd).Save Then
            Me.Btnlopd_Click(Nothing, Nothing)
            _PaginaConErrorMostrada = True
            Exit Sub
        End If
    End Sub

    Private Sub btnAceptar_Click(sender As Object, e As RoutedEventArgs)
        ' The wait cursor is reset here only on the error path, so the user can keep editing the
        ' failed page.
        Mouse.OverrideCursor = Cursors.Wait
        GuardarOpciones()
        ' A page whose save failed is left shown; the cancelled colour-profile prompt still closes.
        If _PaginaConErrorMostrada Then
            Mouse.OverrideCursor = Nothing
            Return
        End If
        RaiseEvent WannaClose()

    End Sub

    Private Sub BtnAceptar_MouseEnter(sender As Object, e As Input.MouseEventArgs)
        lblAceptar.Visibility = Visibility.Visible
    End Sub

    Private Sub BtnAceptar_MouseLeave(sender As Object, e As Input.MouseEventArgs)
        lblAceptar.Visibility = Visibility.Hidden
    End Sub

    ''' <summary>
    ''' Compares eight colour values of the loaded profile with the current OpcionesColores
    ''' settings, each setting turned to a string. It returns True at the first difference, for
    ''' example when only the footer foreground differs, and False when all eight match.
    ''' </summary>
    Private Function PerfilDeColoresSeleccionadoHaCambiado(coloresPerfilSeleccionado As NtnColores) As Boolean
        If coloresPerfilSeleccionado.Color_BackGorund_Cinta <> OpcionesColores.Default.Color_BackGorund_Cinta.ToString Then
            Return True
        ElseIf coloresPerfilSeleccionado.Color_ForeGorund_Cinta <> OpcionesColores.Default.Color_ForeGorund_Cinta.ToString Then
            Return True
        ElseIf coloresPerfilSeleccionado.Color_BackGorund_PanelDoc <> OpcionesColores.Default.Color_BackGorund_PanelDoc.ToString Then
            Return True
        ElseIf coloresPerfilSeleccionado.Color_BackGorund_PanelDocFinal <> OpcionesColores.Default.Color_BackGorund_PanelDocFinal.ToString Then
            Return True
        ElseIf coloresPerfilSeleccionado.Color_BackGorund_Paneles <> OpcionesColores.Default.Color_BackGorund_Paneles.ToString Then
            Return True
        ElseIf coloresPerfilSeleccionado.Color_BackGorund_Pie <> OpcionesColores.Default.Color_BackGorund_Pie.ToString Then
            Return True
        ElseIf coloresPerfilSeleccionado.Color_ForeGorund_PanelDoc <> OpcionesColores.Default.Color_ForeGorund_PanelDoc.ToString Then
            Return True
        ElseIf coloresPerfilSeleccionado.Color_ForeGorund_Pie <> OpcionesColores.Default.Color_ForeGorund_Pie.ToString Then
            Return True
        End If

        Return False
    End Function

    Private Sub btnSVED_Click(sender As Object, e As RoutedEventArgs)
        PnlUserControls.Children.Clear()
        PnlUserControls.Children.Add(FactoriaUserControls.GetntnOpcionesSVED)
    End Sub

    ''' <summary>
    ''' Also called by GuardarOpciones to show this page when its Save fails.
    ''' </summary>
    Private Sub Btnlopd_Click(sender As Object, e As RoutedEventArgs)
        PnlUserControls.Children.Clear()
        PnlUserControls.Children.Add(FactoriaUserControls.GetOpcionesLopd)
    End Sub
End Class

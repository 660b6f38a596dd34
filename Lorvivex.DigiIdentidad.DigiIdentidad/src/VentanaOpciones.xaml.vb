' Shows one options page at a time inside PnlUserControls, taking each page from
' FactoriaUserControls when the window opens or a section button is clicked. The close button runs
' the checks that need several pages together before closing. It stores a changed scanner choice
' and checks whether the current colors match the selected or typed color profile. If they do not,
' it offers to save them or to cancel the close. It also warns when automatic processing was just
' switched on, and remembers that setting for the next close. The preview button switches the
' window between two opacities.
Imports System.Windows
Imports System.Windows.Controls

'/// <summary>
'/// Interaction logic for VentanaOpciones.xaml
'/// </summary>
Partial Public Class VentanaOpciones
	''' <summary>
	''' Holds whether the window is currently in its see-through preview state; only
	''' btnPrevisualizar_Click reads and flips it.
	''' </summary>
	Private Property _Previsualizando As Boolean = False
	Public Sub New()
		InitializeComponent()
		' Emptying the host panel first keeps exactly one page in it; the General page is the one
		' shown on opening.
		Me.PnlUserControls.Children.Clear()
		Me.PnlUserControls.Children.Add(FactoriaUserControls.GetntnOpcionesGeneral())

	End Sub

	''' <summary>
	''' Every section handler follows the same two steps: empty the host panel, then add that
	''' section's page.
	''' </summary>
	Private Sub btnGeneral_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
		Me.PnlUserControls.Children.Clear()
		Me.PnlUserControls.Children.Add(FactoriaUserControls.GetntnOpcionesGeneral())
	End Sub

	Private Sub btnVentana_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
		Me.PnlUserControls.Children.Clear()
		Me.PnlUserControls.Children.Add(FactoriaUserControls.GetntnOpcionesVentana())
	End Sub

	Private Sub btnCarpetas_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
		Me.PnlUserControls.Children.Clear()
		Me.PnlUserControls.Children.Add(FactoriaUserControls.GetntnOpcionesCarpetas())
	End Sub

	Private Sub btnDigitalizacion_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
		Me.PnlUserControls.Children.Clear()
		Me.PnlUserControls.Children.Add(FactoriaUserControls.GetntnOpcionesDigitalizacion())
	End Sub

	Private Sub btnDiccionarios_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
		Me.PnlUserControls.Children.Clear()
		Me.PnlUserControls.Children.Add(FactoriaUserControls.GetntnOpcionesDiccionarios())
	End Sub

	Private Sub btnFormatoSalida_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
		Me.PnlUserControls.Children.Clear()
		Me.PnlUserControls.Children.Add(FactoriaUserControls.GetntnOpcionesFormatoSalida())
	End Sub

	Private Sub btnColorTerapiaCintas_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
		Me.PnlUserControls.Children.Clear()
		Me.PnlUserControls.Children.Add(FactoriaUserControls.GetntnOpcionesColorTerapiaCintas())
	End Sub

	Private Sub btnColorTerapia_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
		Me.PnlUserControls.Children.Clear()
		' Before the colors page is shown, its profile combo box is set to the name of the profile
		' held by Main.perfilesColores.
		FactoriaUserControls.GetntnOpcionesColores().cmbPerfilesColores.SelectedItem = Main.perfilesColores.NombrePerfil

		Me.PnlUserControls.Children.Add(FactoriaUserControls.GetntnOpcionesColores())
	End Sub

	Private Sub btnColorTerapiaPaneles_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
		Me.PnlUserControls.Children.Clear()
		Me.PnlUserControls.Children.Add(FactoriaUserControls.GetntnOpcionesColorTerapiaPaneles())
	End Sub

	Private Sub btnCMC7_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
		Me.PnlUserControls.Children.Clear()
		Me.PnlUserControls.Children.Add(FactoriaUserControls.GetntnOpcionesCMC7())
	End Sub

	''' <summary>
	''' Removing the page from the panel detaches it from this window when the window closes.
	''' </summary>
	Private Sub Window_Closing(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs)
		Me.PnlUserControls.Children.Clear()
	End Sub

	Private Sub btnCerrar_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
		' The scanner name is written only when the selected scanner differs from the stored one;
		' the new value goes through a fresh ntnIdentidad's Configuracion.
		If FactoriaUserControls.GetntnOpcionesDigitalizacion().cmbListaScaner.SelectedValue <> Core.Configuracion.Configuracion.GetEscanerNombre() Then
			Dim ntnIdentidad As New Core.ntnIdentidad
			ntnIdentidad.Configuracion.EscanerNombre = CType(FactoriaUserControls.GetntnOpcionesDigitalizacion().cmbListaScaner.SelectedValue, String)
		End If

		'Comprobación de perfil de colores guardado:
		If ntnOpcionesColores.inicializado Then
			' nColores receives the profile to compare, and the flags decide which prompt, if any,
			' appears.
			Dim nColores As New NtnColores
			Dim cambioColores As Boolean = False
			Dim noMostrarMensajeCambioPerfil As Boolean = False
			Dim nombrePerfilModificado As String = Nothing
			Dim nombrePerfil As String = Nothing
			' The selected item equals the typed text only when the user picked a listed profile
			' unchanged; if the text was edited, nombrePerfil stays Nothing.
			If FactoriaUserControls.GetntnOpcionesColores().cmbPerfilesColores.SelectedItem = FactoriaUserControls.GetntnOpcionesColores().cmbPerfilesColores.Text Then
				nombrePerfil = CType(FactoriaUserControls.GetntnOpcionesColores().cmbPerfilesColores.SelectedItem, String)
			End If

			' With no picked profile there are three cases: empty text marks a change and leads to
			' the cancel prompt; a typed name of an existing profile loads that profile for
			' comparison; an unknown name counts as a change and is kept as the name to save
			' under.
			If nombrePerfil Is Nothing Then
				Dim nombrePerfilNuevo As String = Nothing
				nombrePerfilNuevo = FactoriaUserControls.GetntnOpcionesColores().cmbPerfilesColores.Text
				If String.IsNullOrEmpty(nombrePerfilNuevo) Then
					noMostrarMensajeCambioPerfil = True
					cambioColores = True
				Else
					If nColores.ExistePerfil(nombrePerfilNuevo) Then
						nColores.CargarPerfil(nombrePerfilNuevo, False)
					Else
						cambioColores = True
						nombrePerfilModificado = nombrePerfilNuevo
					End If
				End If
			End If

			' A profile picked from the list is loaded so its colors can be compared below.
			If nombrePerfil IsNot Nothing Then
				nColores.CargarPerfil(nombrePerfil, False)
			End If

			' Each of the eight checks runs only while no difference has been found, comparing the
			' loaded profile's color string with the matching OpcionesColores.Default value as
			' text. For example, if the cinta backgrounds match but the cinta foregrounds differ,
			' the second check sets the flag and the last six are skipped.
			If cambioColores = False AndAlso Not nColores.Color_BackGorund_Cinta = OpcionesColores.Default.Color_BackGorund_Cinta.ToString() Then
				cambioColores = True
			End If
			If cambioColores = False AndAlso Not nColores.Color_ForeGorund_Cinta = OpcionesColores.Default.Color_ForeGorund_Cinta.ToString() Then
				cambioColores = True
			End If
			If cambioColores = False AndAlso Not nColores.Color_BackGorund_PanelDoc = OpcionesColores.Default.Color_BackGorund_PanelDoc.ToString() Then
				cambioColores = True
			End If
			If cambioColores = False AndAlso Not nColores.Color_BackGorund_PanelDocFinal = OpcionesColores.Default.Color_BackGorund_PanelDocFinal.ToString() Then
				cambioColores = True
			End If
			If cambioColores = False AndAlso Not nColores.Color_BackGorund_Paneles = OpcionesColores.Default.Color_BackGorund_Paneles.ToString() Then
				cambioColores = True
			End If
			If cambioColores = False AndAlso Not nColores.Color_BackGorund_Pie = OpcionesColores.Default.Color_BackGorund_Pie.ToString() Then
				cambioColores = True
			End If
			If cambioColores = False AndAlso Not nColores.Color_ForeGorund_PanelDoc = OpcionesColores.Default.Color_ForeGorund_PanelDoc.ToString() Then
				cambioColores = True
			End If
			If cambioColores = False AndAlso Not nColores.Color_ForeGorund_Pie = OpcionesColores.Default.Color_ForeGorund_Pie.ToString() Then
				cambioColores = True
			End If
			If cambioColores Then
				' With no profile name, answering Yes returns early so the window stays open for
				' saving; answering No falls through and the window closes.
				If noMostrarMensajeCambioPerfil Then
					If MessageBoxResult.Yes <> MessageBox.Show("No hay ningún nombre de perfil seleccionado." & vbNewLine & vbNewLine & "Si los cambios de la configuración de colores no están almacenados en un perfil, al cerrar la aplicación se perderán los cambios en los colores de la aplicación." & vbNewLine & vbNewLine & "¿Desea cancelar el cierre de la ventana para poder guardar un perfil de colores?", "Perfil no guardado", MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.Yes) Then

					Else
						Return
					End If
				ElseIf nombrePerfilModificado IsNot Nothing Then
					' For a new name, Yes saves the current colors under it; on success the combo
					' box list is reloaded so the new profile appears.
					If MessageBoxResult.Yes = MessageBox.Show("No ha guardado las modificaciones de los colores del perfil seleccionado." & vbNewLine & vbNewLine & "Si los cambios de la configuración de colores no están almacenados en un perfil, al cerrar la aplicación se perderán los cambios en los colores de la aplicación." & vbNewLine & vbNewLine & "¿Desea guardar la configuración de colores actual en el perfil """ & nombrePerfilModificado & """?", "Perfil no guardado", MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.Yes) Then
						If Lorvivex.DigiIdentidad.DigiIdentidad.Main.perfilesColores.GuardarPerfilActual(nombrePerfilModificado, True) Then
							FactoriaUserControls.GetntnOpcionesColores().cmbPerfilesColores.ItemsSource = Lorvivex.DigiIdentidad.DigiIdentidad.Main.perfilesColores.ObtenerListaPerfiles()
						End If
					End If
				Else
					' Otherwise the colors differ from the loaded existing profile, and Yes
					' overwrites that profile by name before reloading the list.
					If MessageBox.Show("No ha guardado las modificaciones de los colores del perfil seleccionado." & vbNewLine & vbNewLine & "Si los cambios de la configuración de colores no están almacenados en un perfil, al cerrar la aplicación se perderán los cambios en los colores de la aplicación." & vbNewLine & vbNewLine & "¿Desea guardar la configuración de colores actual en el perfil """ & nColores.NombrePerfil & """?", "Perfil no guardado", MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.Yes) = MessageBoxResult.Yes Then
						If Lorvivex.DigiIdentidad.DigiIdentidad.Main.perfilesColores.GuardarPerfilActual(nColores.NombrePerfil, True) Then
							FactoriaUserControls.GetntnOpcionesColores().cmbPerfilesColores.ItemsSource = Lorvivex.DigiIdentidad.DigiIdentidad.Main.perfilesColores.ObtenerListaPerfiles()
						End If

					End If


				End If
			End If
		End If

		' The restart warning appears only when the option is checked now and was unchecked at the
		' previous close, so it is not repeated on later closes.
		If FactoriaUserControls.GetntnOpcionesDigitalizacion().chkProcesarScanSnapAutomatico.IsChecked AndAlso Not ntnOpcionesDigitalizacion.ValorProcesarScanSnapAutomaticoAnterior Then
			MsgBox("Para que la opción ""Procesar imágenes digitalizadas en la carpeta 'Sin Procesar' automáticamente"" tenga efecto, debe reiniciar DigiIdentidad", MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly, "Advertencia")

		End If
		' Recording the current state makes it the baseline for the comparison at the next close.
		ntnOpcionesDigitalizacion.ValorProcesarScanSnapAutomaticoAnterior = CBool(FactoriaUserControls.GetntnOpcionesDigitalizacion().chkProcesarScanSnapAutomatico.IsChecked)
		' This point is reached unless the user chose to cancel in the empty-profile prompt.
		Me.Close()
	End Sub

	Private Sub btnPrevisualizar_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
		' The opacity is chosen from the state before the toggle: the first click (False) gives
		' 0.5, the next gives 0.95, and the flag then flips.
		Me.Opacity = If(_Previsualizando, 0.95, 0.5)
		_Previsualizando = Not _Previsualizando
	End Sub


End Class

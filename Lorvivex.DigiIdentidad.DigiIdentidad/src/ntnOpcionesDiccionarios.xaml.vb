' WPF user control for dictionary options. On load, it sizes its main box to the parent panel and
' applies the "no dictionaries" rule, which clears and disables the two confirmation check boxes.
' It launches an external dictionary editor with the current UI culture and blocks until the
' editor exits, then reloads the dictionaries. It can also reload the saved settings or open a
' restore dialog. Hover handlers show explanatory labels, and the title panel drags the window.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports WPFLocalizeExtension.Engine
Imports Lorvivex.DigiIdentidad.Localization


Public Class ntnOpcionesDiccionarios


	''' <summary>
	''' Full editor path, built by appending the executable name to the application folder path.
	''' </summary>
	Private Property RutaDiccionario As String = ModOpcionesCarpetas.RutaCarpetaAplicacion() & "Lorvivex.DigiIdentidad.EditorDeDiccionarios.exe"

	Public Sub New()


		InitializeComponent()

		' Parent is assigned by Loaded, so the sizing in OnLoad can read it.
		AddHandler Me.Loaded, AddressOf OnLoad
	End Sub

	''' <summary>
	''' Parent must be a DockPanel or DirectCast throws. Width is 60% of the parent, capped at 600:
	''' a parent 800 wide gives 480, and one 1200 wide gives 720, capped to 600.
	''' </summary>
	Private Sub OnLoad()
		Dim Padre As DockPanel = DirectCast(Me.Parent, DockPanel)
		Dim Maximo As Double = Padre.ActualWidth * 0.6
		If Maximo > 600 Then Maximo = 600
		vbprincipal.Width = Maximo
	End Sub
	Private Sub CancelarCambios_Click(sender As Object, e As RoutedEventArgs)
		Dim textoMensaje As String = LocalizeResources.GetString(ResourceKeys.ntnOpcionesDiccionariosCodeBehind_CancelarCambios_Click_MsgBoxEstaUsted) & vbCr & LocalizeResources.GetString(ResourceKeys.ntnOpcionesDiccionariosCodeBehind_CancelarCambios_Click_MsgBoxSeRestableceran)
		Dim tituloMensaje As String = LocalizeResources.GetString(ResourceKeys.ntnOpcionesDiccionariosCodeBehind_CancelarCambios_Click_MsgBoxDeseaContinuar)

		' Answering No keeps current edits. Yes reloads the persisted values, discarding unsaved
		' changes.
		If MsgBox(textoMensaje, MsgBoxStyle.YesNo Or MsgBoxStyle.Question, tituloMensaje) = MsgBoxResult.No Then
			Exit Sub
		End If
		OpcionesDiccionarios.Default.Reload()
	End Sub

	Private Sub btnAbrirDiccionarios_Click(sender As Object, e As RoutedEventArgs)
		' The culture name is passed as the editor's only command-line argument.
		Dim culture As String = LocalizeDictionary.CurrentCulture.ToString()
		Dim procesoEditor As Process = Process.Start(RutaDiccionario, culture)
		' Blocks the UI thread until the editor closes, so the reload below sees the dictionaries
		' as the editor left them.
		procesoEditor.WaitForExit()
		procesoEditor.Dispose()
		'Cuando procesoEditor termina es porque cerramos los diccionarios hay que recargarlos

		Main.RecargarDiccionarios()
	End Sub

	Private Sub chkNoUsarDiccionarios_Checked(sender As Object, e As RoutedEventArgs)
		' Checked can fire while XAML is still being parsed, before these controls exist, hence
		' the null checks.
		If Not chkConfirmarCorrecciones Is Nothing Then
			chkConfirmarCorrecciones.IsChecked = False
			chkConfirmarCorrecciones.IsEnabled = False
		End If
		If Not chkConfirmarTerminos Is Nothing Then
			chkConfirmarTerminos.IsChecked = False
			chkConfirmarTerminos.IsEnabled = False
		End If
	End Sub
	Private Sub chkNoUsarDiccionarios_Unchecked(sender As Object, e As RoutedEventArgs)
		' Re-enables the boxes but leaves them unchecked.
		chkConfirmarCorrecciones.IsEnabled = True
		chkConfirmarTerminos.IsEnabled = True
	End Sub
	''' <summary>
	''' Applies the same rule at load, since a box already checked when shown may not raise Checked
	''' afterwards.
	''' </summary>
	Private Sub UserControl_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
		If chkNoUsarDiccionarios.IsChecked Then
			If Not chkConfirmarCorrecciones Is Nothing Then
				chkConfirmarCorrecciones.IsChecked = False
				chkConfirmarCorrecciones.IsEnabled = False
			End If
			If Not chkConfirmarTerminos Is Nothing Then
				chkConfirmarTerminos.IsChecked = False
				chkConfirmarTerminos.IsEnabled = False
			End If
		End If
	End Sub

	Private Sub LimpiarDiccionarios_Click(sender As Object, e As RoutedEventArgs)
		' RestaurarDiccionarios
		Dim prodEditar As SeleccionarDiccionariosARestaurar = New SeleccionarDiccionariosARestaurar()
		' ShowDialog blocks until the restore dialog is dismissed.
		prodEditar.ShowDialog()
		prodEditar.Close()
	End Sub

	Private Sub btnAbrirDiccionarios_MouseEnter(sender As Object, e As System.Windows.Input.MouseEventArgs)
		lblAbrirDiccionarios.Visibility = Windows.Visibility.Visible
	End Sub

	Private Sub btnAbrirDiccionarios_MouseLeave(sender As Object, e As System.Windows.Input.MouseEventArgs)
		lblAbrirDiccionarios.Visibility = Windows.Visibility.Hidden
	End Sub

	Private Sub btnLimpiarDicionarios_MouseEnter(sender As Object, e As System.Windows.Input.MouseEventArgs)
		' lblDescartar is shared with the cancel button, so each MouseEnter sets its own text
		' before showing it.
		lblDescartar.Content = LocalizeResources.GetString(ResourceKeys.btnLimpiarDicionariosCodeBehind_MouseEnter_lblDescartarContent)
		lblDescartar.Visibility = Windows.Visibility.Visible
	End Sub

	Private Sub btnLimpiarDicionarios_MouseLeave(sender As Object, e As System.Windows.Input.MouseEventArgs)
		lblDescartar.Visibility = Windows.Visibility.Hidden
	End Sub
	Private Sub btnCancelCambios_MouseEnter(sender As Object, e As System.Windows.Input.MouseEventArgs)
		lblDescartar.Content = LocalizeResources.GetString(ResourceKeys.ntnOpcionesDiccionariosCodeBehind_btnLimpiarDicionarios_MouseEnter_lblDescartarContent)
		lblDescartar.Visibility = Windows.Visibility.Visible
	End Sub

	Private Sub btnCancelCambios_MouseLeave(sender As Object, e As System.Windows.Input.MouseEventArgs)
		lblDescartar.Visibility = Windows.Visibility.Hidden
	End Sub

	Private Sub pnlTitulo_MouseLeftButtonDown(sender As Object, e As System.Windows.Input.MouseButtonEventArgs)
		Dim ventana As Window = Window.GetWindow(Me)
		' DragMove needs the left button held down, which this handler's event guarantees.
		ventana.DragMove()
	End Sub

	Private Sub pnlTitulo_MouseEnter(sender As Object, e As System.Windows.Input.MouseEventArgs)

	End Sub

	Private Sub pnlTitulo_MouseLeave(sender As Object, e As System.Windows.Input.MouseEventArgs)

	End Sub
End Class

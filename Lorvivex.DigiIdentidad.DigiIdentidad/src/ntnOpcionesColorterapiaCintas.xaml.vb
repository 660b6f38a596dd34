' A WPF user control with two colour choosers, each an expander holding a colour picker and a
' stored colour element. Opening an expander loads the stored colour into its picker. Accept
' writes the picker's choice back and collapses the expander, while Cancel only collapses it. A
' shared copied colour lets the copy button on either picker feed the paste command on either
' picker, and picking a list entry sets the matching picker. Two buttons either reset or reload
' the OpcionesColores settings and then resynchronise the current colour profile.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media
Imports ColorPickerControls.Converters
Imports ColorPicker
Imports ColorPicker.ColorDefaultDialogs

Partial Public Class ntnOpcionesColorterapiaCintas
    Inherits UserControl

#Region "Propiedades"
    ''' <summary>
    ''' Shared by every instance of the control. Its initial value is the default Color, with all
    ''' four channels zero.
    ''' </summary>
    Public Shared myColorCopiado As New Color
    Public Shared cmdPegarColor As New RoutedCommand
#End Region

    Private Sub cmdCopyColor_Click(sender As Object, e As RoutedEventArgs)
        Try

            ' Sender is late-bound, so this needs any element with a Name. An unmatched name
            ' leaves the copied colour unchanged, but both paste buttons are still repainted
            ' below.
            Select Case sender.Name.ToString
                Case "btFullAlphaCopy"
                    myColorCopiado = (cpFullAlpha.SelectedColor)
                Case "btPizarraFondoCopy"
                    myColorCopiado = (cpFullAlphaPizarraFondo.SelectedColor)
            End Select

            ' Both paste buttons show the copied colour, since either picker can paste it.
            btFullAlphaPaste.Background = New SolidColorBrush(myColorCopiado)
            btPizarraFondoPaste.Background = New SolidColorBrush(myColorCopiado)

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub cmdPegarColorExecuted(sender As Object, e As ExecutedRoutedEventArgs)
        Dim name As String

        ' OriginalSource is the button that raised the command, and it selects the target picker.
        ' A name that matches neither button does nothing.
        name = e.OriginalSource.Name.ToString

        Select Case name
            Case "btFullAlphaPaste"
                cpFullAlpha.SelectedColor = myColorCopiado
            Case "btPizarraFondoPaste"
                cpFullAlphaPizarraFondo.SelectedColor = myColorCopiado
        End Select

    End Sub

    Private Sub cmdPegarColorCanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        ' Comparing with Nothing tests against the default Color. Paste stays disabled until a
        ' colour is copied, and copying a colour with all channels zero still leaves it disabled.
        If myColorCopiado = Nothing Then
            e.CanExecute = False
        Else
            e.CanExecute = True
        End If
    End Sub

    Private Sub exFullAlpha_Expanded(sender As Object, e As RoutedEventArgs)
        Try
            ' Setting both InitialColor and SelectedColor makes the picker start from the stored
            ' colour and discards edits that were never accepted.
            cpFullAlpha.InitialColor = cdFullAlpha.Color
            cpFullAlpha.SelectedColor = cdFullAlpha.Color
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub btFullAlphaAccept_Click(sender As Object, e As RoutedEventArgs)
        Try
            ' Only Accept commits the picker's colour to the stored colour.
            cdFullAlpha.Color = cpFullAlpha.SelectedColor
            exFullAlpha.IsExpanded = False
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub btFullAlphaCancel_Click(sender As Object, e As RoutedEventArgs)
        Try
            exFullAlpha.IsExpanded = False
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub PizarraColorFondo_Expanded(sender As Object, e As RoutedEventArgs)
        Try
            cpFullAlphaPizarraFondo.InitialColor = cdFullAlphaPizarraFondo.Color
            cpFullAlphaPizarraFondo.SelectedColor = cdFullAlphaPizarraFondo.Color
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub btPizarraFondoAccept_Click(sender As Object, e As RoutedEventArgs)
        Try
            cdFullAlphaPizarraFondo.Color = cpFullAlphaPizarraFondo.SelectedColor
            PizarraColorFondo.IsExpanded = False
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub btPizarraFondoCancel_Click(sender As Object, e As RoutedEventArgs)
        Try
            PizarraColorFondo.IsExpanded = False
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub RetablecerOpcionesVentana_Click(sender As Object, e As RoutedEventArgs)
        ' Answering No leaves settings and profiles untouched.
        If MsgBox("¿Está usted seguro de restablecer, las opciones con los valores por defecto de la aplicación?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "¿Desea Continuar?") = MsgBoxResult.No Then Exit Sub
        Dim opciones = OpcionesColores.Default
        ' After the reset, the profile object is refreshed from the current configuration, and the
        ' profile combo box is set to its name.
        opciones.Reset()

        Main.perfilesColores.ObtenerDeConfiguracionActual()
        FactoriaUserControls.GetntnOpcionesColores.cmbPerfilesColores.SelectedItem = Main.perfilesColores.NombrePerfil
        ' If a profile with that name exists it is loaded. Otherwise the current configuration is
        ' saved under that name.
        If Main.perfilesColores.ExistePerfil(Main.perfilesColores.NombrePerfil) Then
            Main.perfilesColores.CargarPerfil(Main.perfilesColores.NombrePerfil, True)
        Else
            Main.perfilesColores.GuardarPerfilActual(Main.perfilesColores.NombrePerfil, True)
        End If
    End Sub

    Private Sub CancelarCambios_Click(sender As Object, e As RoutedEventArgs)

        If MsgBox("¿Está usted seguro de cancelar los cambios?" + vbCr + _
"Se restablecerán las últimas opciones guardadas", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "¿Desea Continuar?") = MsgBoxResult.No Then Exit Sub
        Dim opciones = OpcionesColores.Default
        ' Reload rereads the last saved values instead of the defaults. The profile resync that
        ' follows matches the restore handler.
        opciones.Reload()
        Main.perfilesColores.ObtenerDeConfiguracionActual()
        FactoriaUserControls.GetntnOpcionesColores.cmbPerfilesColores.SelectedItem = Main.perfilesColores.NombrePerfil

        If Main.perfilesColores.ExistePerfil(Main.perfilesColores.NombrePerfil) Then
            Main.perfilesColores.CargarPerfil(Main.perfilesColores.NombrePerfil, True)
        Else
            Main.perfilesColores.GuardarPerfilActual(Main.perfilesColores.NombrePerfil, True)
        End If
    End Sub

    Private Sub lb_SelectionChanged(sender As Object, e As SelectionChangedEventArgs) Handles lbFullAlpha.SelectionChanged, lbFullAlphaPizarraFondo.SelectionChanged
        Dim bc As New BrushConverter
        Dim scbrush As SolidColorBrush
        Dim c As Color
        ' The selected item's Name is parsed as a brush string, so "Red" yields a solid red brush.
        ' This requires a selected item whose Name BrushConverter accepts, and there is no Try
        ' here.
        scbrush = bc.ConvertFromString(sender.SelectedValue.Name)
        c = scbrush.Color

        ' The list that raised the event decides which picker receives the colour.
        If sender.Equals(lbFullAlpha) Then
            cpFullAlpha.SelectedColor = c
        Else
            If sender.Equals(lbFullAlphaPizarraFondo) Then
                cpFullAlphaPizarraFondo.SelectedColor = c
            End If
        End If
    End Sub

End Class

' Code-behind for a color-options panel that edits six color areas (Paneles, FondoDoc,
' FondoDocFinal, FrenteDoc, FondoMarc, FondoMini), each with an expander, a color picker and an
' object whose Color property holds the stored value. Expanding an area loads the stored color
' into its picker, Accept writes the picker's color back and collapses, and Cancel only collapses,
' so an edit persists only through Accept. Colors can also be set by picking an entry in each
' area's list box, or copied from one picker to another through a shared color and a routed paste
' command. Two further buttons reset or reload the color settings and then bring the color-profile
' object and its combo box back in line with them.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports System.Windows.Input
Imports ColorPicker

Partial Public Class ntnOpcionesColorterapiaPaneles

    ''' <summary>
    ''' Shared, so a copied color is kept at class level rather than per panel instance; the copy
    ''' handler sets it and the paste handlers read it.
    ''' </summary>
    Public Shared myColorCopiado As New Color
    ''' <summary>
    ''' Shared routed command whose Executed and CanExecute handlers are cmdPegarColorExecuted and
    ''' cmdPegarColorCanExecute below.
    ''' </summary>
    Public Shared cmdPegarColor As New RoutedCommand


    'FondoDoc *******************************************************************************************************
    Private Sub FondoDoc_Expanded(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        Try
            ' Both the initial and the selected color come from the stored value, so each time the
            ' area opens the picker starts from what was last accepted, and an edit abandoned with
            ' Cancel is gone.
            Me.cpFullAlphaFondoDoc.InitialColor = Me.cdFullAlphaFondoDoc.Color
            Me.cpFullAlphaFondoDoc.SelectedColor = Me.cdFullAlphaFondoDoc.Color
        Catch ex As Exception
            ' Every handler in this pattern shows the exception text in a message box instead of
            ' letting it propagate.
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub btFondoDocAccept_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        Try
            ' In this class, only this line writes the stored FondoDoc color; picker changes from
            ' the list box or a paste stay in the picker until Accept.
            Me.cdFullAlphaFondoDoc.Color = Me.cpFullAlphaFondoDoc.SelectedColor
            Me.FondoDoc.IsExpanded = False
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    Private Sub btFondoDocCancel_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        Try
            ' Collapses without copying the picker back, so the stored color stays as it was.
            Me.FondoDoc.IsExpanded = False
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    'Paneles********************************************************************************************************
    Private Sub exPaneles_Expanded(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        Try
            ' Same load-on-expand pattern as FondoDoc, for the Paneles picker.
            Me.cpPaneles.InitialColor = Me.cdPaneles.Color
            Me.cpPaneles.SelectedColor = Me.cdPaneles.Color
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub btPanelesAccept_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        Try
            ' Accept for Paneles: the only write of the stored Paneles color in this class.
            Me.cdPaneles.Color = Me.cpPaneles.SelectedColor
            Me.exPaneles.IsExpanded = False
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    Private Sub btPanelesCancel_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        Try
            Me.exPaneles.IsExpanded = False
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    'FondoMini ********************************************************************************************************
    Private Sub exFondoMini_Expanded(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        Try
            ' Same load-on-expand pattern, for FondoMini.
            Me.cpFondoMini.InitialColor = Me.cdFondoMini.Color
            Me.cpFondoMini.SelectedColor = Me.cdFondoMini.Color
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub btFondoMiniAccept_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        Try
            ' Accept for FondoMini, followed by collapsing its expander.
            Me.cdFondoMini.Color = Me.cpFondoMini.SelectedColor
            Me.exFondoMini.IsExpanded = False
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    Private Sub btFondoMiniCancel_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        Try
            Me.exFondoMini.IsExpanded = False
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    'FondoMarc ********************************************************************************************************
    Private Sub FondoMarc_Expanded(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        Try
            ' Same load-on-expand pattern, for FondoMarc.
            Me.cpFullAlphaFondoMarc.InitialColor = Me.cdFullAlphaFondoMarc.Color
            Me.cpFullAlphaFondoMarc.SelectedColor = Me.cdFullAlphaFondoMarc.Color
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub btFondoMarcAccept_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        Try
            ' Accept for FondoMarc; its Cancel below only collapses.
            Me.cdFullAlphaFondoMarc.Color = Me.cpFullAlphaFondoMarc.SelectedColor
            Me.FondoMarc.IsExpanded = False
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    Private Sub btFondoMarcCancel_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        Try
            Me.FondoMarc.IsExpanded = False
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    'Copiar y Pegar colores **********************************************************************
    'Copiar

    Private Sub cmdCopyColor_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        Try
            ' Late-bound: sender must expose a Name member, and the name of the clicked copy
            ' button selects which picker's color is copied.
            Dim picker As String = sender.Name.ToString
            ' A name matching no case leaves myColorCopiado unchanged, yet the paste buttons below
            ' are still repainted with it.
            Select Case picker
                Case "btFondoDocCopy"
                    myColorCopiado = Me.cpFullAlphaFondoDoc.SelectedColor
                Case "btFondoDocFinalCopy"
                    myColorCopiado = Me.cpFullAlphaFondoDocFinal.SelectedColor
                Case "btFrenteDocCopy"
                    myColorCopiado = Me.cpFullAlphaFrenteDoc.SelectedColor
                Case "btPanelesCopy"
                    myColorCopiado = Me.cpPaneles.SelectedColor
                Case "btFondoMarcCopy"
                    myColorCopiado = Me.cpFullAlphaFondoMarc.SelectedColor
                Case "btFondoMiniCopy"
                    myColorCopiado = Me.cpFondoMini.SelectedColor
            End Select
            ' All six paste buttons are painted with the copied color as a visible preview, each
            ' getting its own new brush.
            Me.btPanelesPaste.Background = New SolidColorBrush(myColorCopiado)
            Me.btFondoDocPaste.Background = New SolidColorBrush(myColorCopiado)
            Me.btFondoDocFinalPaste.Background = New SolidColorBrush(myColorCopiado)
            Me.btFondoMarcPaste.Background = New SolidColorBrush(myColorCopiado)
            Me.btFondoMiniPaste.Background = New SolidColorBrush(myColorCopiado)
            Me.btFrenteDocPaste.Background = New SolidColorBrush(myColorCopiado)
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    'Pegar
    Private Sub cmdPegarColorExecuted(ByVal sender As Object, ByVal e As System.Windows.Input.ExecutedRoutedEventArgs)
        ' The paste target is chosen from the name of the element that raised the command, so each
        ' paste button's name must match one of these cases exactly; any other name does nothing.
        Dim picker As String = e.OriginalSource.Name.ToString
        Select Case picker
            Case "btFondoDocPaste"
                ' Pasting sets only the picker; the stored color changes only if that area's
                ' Accept is then clicked.
                Me.cpFullAlphaFondoDoc.SelectedColor = myColorCopiado
            Case "btFrenteDocPaste"
                Me.cpFullAlphaFrenteDoc.SelectedColor = myColorCopiado
            Case "btFondoDocFinalPaste"
                Me.cpFullAlphaFondoDocFinal.SelectedColor = myColorCopiado
            Case "btPanelesPaste"
                Me.cpPaneles.SelectedColor = myColorCopiado
            Case "btFondoMarcPaste"
                Me.cpFullAlphaFondoMarc.SelectedColor = myColorCopiado
            Case "btFondoMiniPaste"
                Me.cpFondoMini.SelectedColor = myColorCopiado
        End Select
    End Sub
    Private Sub cmdPegarColorCanExecute(ByVal sender As Object, ByVal e As System.Windows.Input.CanExecuteRoutedEventArgs)
        ' Paste is enabled only while the shared copied color differs from the default Color
        ' value, which is what the field holds until a copy assigns it.
        If myColorCopiado = Nothing Then
            e.CanExecute = False
        Else
            e.CanExecute = True
        End If
    End Sub
    'RetablecerOpcionesVentana ***************************************************************************
    'Tab Colores

    Private Sub RetablecerOpcionesVentana_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        ' With a Yes/No style the box returns either Yes or No; No leaves every setting untouched.
        Dim resultado As MsgBoxResult = MsgBox("¿Está usted seguro de restablecer, las opciones con los valores por defecto de la aplicación?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "¿Desea Continuar?")

        If resultado = MsgBoxResult.No Then Exit Sub

        ' Restores the OpcionesColores settings to their defaults before the profile object is
        ' refreshed, so the following steps work from the reset values.
        OpcionesColores.Default.Reset()
        Main.perfilesColores.ObtenerDeConfiguracionActual()
        Dim f As ntnOpcionesColores
        ' The colors-options control is obtained from the factory, and its profile combo box is
        ' set to the current profile name.
        f = FactoriaUserControls.GetntnOpcionesColores
        f.cmbPerfilesColores.SelectedItem = Main.perfilesColores.NombrePerfil
        ' An existing profile of that name is loaded; otherwise the current settings are saved
        ' under that name, with True passed in both calls.
        If Main.perfilesColores.ExistePerfil(Main.perfilesColores.NombrePerfil) Then
            Main.perfilesColores.CargarPerfil(Main.perfilesColores.NombrePerfil, True)
        Else
            Main.perfilesColores.GuardarPerfilActual(Main.perfilesColores.NombrePerfil, True)
        End If
    End Sub

    Private Sub CancelarCambios_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        Dim resultado As MsgBoxResult = MsgBox("¿Está usted seguro de cancelar los cambios?" + Chr(13) + "Se restablecerán las últimas opciones guardadas", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "¿Desea Continuar?")

        If resultado = MsgBoxResult.No Then Exit Sub

        ' Same sequence as RetablecerOpcionesVentana_Click, except that Reload brings back the
        ' last saved settings instead of the defaults; both handlers must stay in step if either
        ' changes.
        OpcionesColores.Default.Reload()
        Main.perfilesColores.ObtenerDeConfiguracionActual()
        Dim f As ntnOpcionesColores
        f = FactoriaUserControls.GetntnOpcionesColores
        f.cmbPerfilesColores.SelectedItem = Main.perfilesColores.NombrePerfil
        If Main.perfilesColores.ExistePerfil(Main.perfilesColores.NombrePerfil) Then
            Main.perfilesColores.CargarPerfil(Main.perfilesColores.NombrePerfil, True)
        Else
            Main.perfilesColores.GuardarPerfilActual(Main.perfilesColores.NombrePerfil, True)
        End If
    End Sub

    'FrenteDoc Paneles********************************************************************************************************
    Private Sub FrenteDoc_Expanded(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        Try
            ' Same load-on-expand pattern, for FrenteDoc.
            Me.cpFullAlphaFrenteDoc.InitialColor = Me.cdFullAlphaFrenteDoc.Color
            Me.cpFullAlphaFrenteDoc.SelectedColor = Me.cdFullAlphaFrenteDoc.Color
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub btFrenteDocAccept_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        Try
            ' Accept for FrenteDoc: the only write of its stored color in this class.
            Me.cdFullAlphaFrenteDoc.Color = Me.cpFullAlphaFrenteDoc.SelectedColor
            Me.FrenteDoc.IsExpanded = False
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    Private Sub btFrenteDocCancel_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        Try
            Me.FrenteDoc.IsExpanded = False
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    'FondoDocFinal ********************************************************************************************************************
    Private Sub btFondoDocFinalAccept_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        Try
            ' Accept for FondoDocFinal; its Expanded handler, defined after it, loads the picker
            ' in the same way as the other areas.
            Me.cdFullAlphaFondoDocFinal.Color = Me.cpFullAlphaFondoDocFinal.SelectedColor
            Me.FondoDocFinal.IsExpanded = False
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub FondoDocFinal_Expanded(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        Try
            ' Initial and selected color both come from the stored FondoDocFinal color.
            Me.cpFullAlphaFondoDocFinal.InitialColor = Me.cdFullAlphaFondoDocFinal.Color
            Me.cpFullAlphaFondoDocFinal.SelectedColor = Me.cdFullAlphaFondoDocFinal.Color
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    Private Sub btFondoDocFinalCancel_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        Try
            ' Cancel for FondoDocFinal only collapses, leaving the stored color as it was.
            Me.FondoDocFinal.IsExpanded = False
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    Private Sub lb_SelectionChanged(ByVal sender As System.Object, ByVal e As System.Windows.Controls.SelectionChangedEventArgs) Handles lbPaneles.SelectionChanged, lbFullAlphaFondoDocFinal.SelectionChanged, lbFullAlphaFrenteDoc.SelectionChanged, lbFullAlphaFondoDoc.SelectionChanged, lbFondoMini.SelectionChanged, lbFullAlphaFondoMarc.SelectionChanged
        ' One handler serves all six list boxes; the selected item's Name string is parsed as a
        ' brush, so each item must be named with a string BrushConverter accepts.
        Dim b As New Windows.Media.BrushConverter()
        ' For example, an item named "Red" converts to a SolidColorBrush whose Color is A=255,
        ' R=255, G=0, B=0, and that color is then sent to the matching picker.
        Dim brocha As SolidColorBrush = CType(b.ConvertFromString(sender.SelectedValue.Name), SolidColorBrush)
        Dim colorCoincidente As Color = brocha.Color
        ' The sender is compared with each list box to find its picker; like a paste, this changes
        ' only the picker until Accept.
        If sender.Equals(Me.lbPaneles) Then
            Me.cpPaneles.SelectedColor = colorCoincidente
        ElseIf sender.Equals(Me.lbFullAlphaFondoDocFinal) Then
            Me.cpFullAlphaFondoDocFinal.SelectedColor = colorCoincidente
        ElseIf sender.Equals(Me.lbFullAlphaFrenteDoc) Then
            Me.cpFullAlphaFrenteDoc.SelectedColor = colorCoincidente
        ElseIf sender.Equals(Me.lbFullAlphaFondoDoc) Then
            Me.cpFullAlphaFondoDoc.SelectedColor = colorCoincidente
        ElseIf sender.Equals(Me.lbFondoMini) Then
            Me.cpFondoMini.SelectedColor = colorCoincidente
        ElseIf sender.Equals(Me.lbFullAlphaFondoMarc) Then
            Me.cpFullAlphaFondoMarc.SelectedColor = colorCoincidente
        End If
    End Sub
End Class

' Code-behind for a color options panel. Each collapsible section pairs a color picker (cp...)
' with a stored color element (cd...). Opening a section loads the stored color into its picker,
' Accept writes the picker's color back to the element, and Cancel only closes the section. Each
' Expanded handler collapses the other sections through a shared list, so normally one section is
' open at a time. A Shared copied color lets the Copy buttons capture a picker's value, tint the
' Paste buttons, and feed a routed paste command aimed at the picker whose button raised it.
' Profile buttons load, save and delete named color sets through perfilesColores, and two
' confirmed actions reset or reload OpcionesColores.Default before resyncing the current profile.
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Input
Imports System.Windows.Media
Imports ColorPicker
Imports ColorPickerControls.Pickers
Imports Lorvivex.DigiIdentidad.DigiIdentidad.Main
Imports Lorvivex.DigiIdentidad.Localization


''' <summary>
''' Accepted colors live on the cd... elements and pending ones on the cp... pickers, so an edit in
''' a section is committed only when its Accept handler copies the picker's color to the element.
''' </summary>
Public Class ntnOpcionesColores

#Region " - Properties -"

    ''' <summary>
    ''' Sections that take part in the one-open-at-a-time rule. LlenarListaDeExpanders fills it once
    ''' and CerrarOtrosExpandersAbiertos reads it. A section left out of this list is not collapsed
    ''' when another opens.
    ''' </summary>
    Private ReadOnly listaDeExpanders As New List(Of Expander)
    ''' <summary>
    ''' Shared, so a color copied in one instance of the panel can still be pasted in another.
    ''' Assigning Nothing gives the default Color value, which cmdPegarColorCanExecute treats as
    ''' nothing copied.
    ''' </summary>
    Public Shared myColorCopiado As Color = Nothing
    ''' <summary>
    ''' Paste command whose execution and enabling are handled by cmdPegarColorExecuted and
    ''' cmdPegarColorCanExecute below.
    ''' </summary>
    Public Shared cmdPegarColor As New RoutedCommand
    ''' <summary>
    ''' Set at the end of the constructor. Because it is Shared, it stays True for every later
    ''' instance once the first one has been built.
    ''' </summary>
    Shared Friend inicializado As Boolean = False

#End Region

#Region " - Constructor -"

    Public Sub New()
        'This call is required by the designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.
        Try
            cmbPerfilesColores.ItemsSource = perfilesColores.ObtenerListaPerfiles
            ' The combo is filled before the selection is set, because a ComboBox ignores a
            ' SelectedItem that is not among its items.
            cmbPerfilesColores.SelectedItem = perfilesColores.NombrePerfil

        Catch ex As Exception
            ' A failure while loading profiles is reported but does not stop construction, so the
            ' color sections still work even with no profiles listed.
            MsgBox(ex.Message)
        End Try

        ' The list has to be filled before any section is opened, otherwise
        ' CerrarOtrosExpandersAbiertos has nothing to collapse.
        LlenarListaDeExpanders()

        ' The first section starts open, so a picker is visible as soon as the panel appears.
        exFullAlpha.IsExpanded = True
        inicializado = True

    End Sub


#End Region

#Region " - Métodos - "

#Region " - Metodos para controlar que se quede desplegada solo una - "

    ''' <summary>
    ''' Registers the sections for the one-open rule. A section added here also needs its Expanded
    ''' handler to call CerrarOtrosExpandersAbiertos so that opening it closes the others.
    ''' </summary>
    Private Sub LlenarListaDeExpanders()

        listaDeExpanders.Add(exFullAlpha)
        listaDeExpanders.Add(PizarraColorFondo)
        listaDeExpanders.Add(exPaneles)
        listaDeExpanders.Add(exFullAlpha)
        listaDeExpanders.Add(exFondoMini)
        listaDeExpanders.Add(FondoMarc)
        listaDeExpanders.Add(FrenteDoc)
        listaDeExpanders.Add(FondoDocFinal)
        listaDeExpanders.Add(FondoDoc)
    End Sub


    ''' <summary>
    ''' Collapses every listed section except exp, compared with Equals, which for WPF controls is
    ''' reference identity. Callers pass the sender of an Expanded event, so the section just opened
    ''' stays open. If exp is not in the list, every listed section is collapsed.
    ''' </summary>
    Private Sub CerrarOtrosExpandersAbiertos(ByVal exp As Expander)
        For Each _exp As Expander In listaDeExpanders
            If Not _exp.Equals(exp) Then
                _exp.IsExpanded = False
            End If
        Next
    End Sub

    'escuchamos el evento Expanded de cada uno, deberia haber sólo uno abierto a la vez.
#End Region

#Region " - Primer expander Fondo Totalmente transparente Color Cinta y Menus Principales- "


    ''' <summary>
    ''' Seeds the picker from the stored element each time the section opens. Any edits left over
    ''' from a cancelled visit are discarded, and the picker shows the last accepted color.
    ''' InitialColor and SelectedColor both get that color so the picker's starting and current
    ''' values match.
    ''' </summary>
    Private Sub exFullAlpha_Expanded(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
        Try
            'Recupero los colores del dispositivo de exFull

            Me.cpFullAlpha.InitialColor = cdFullAlpha.Color
            cpFullAlpha.SelectedColor = cdFullAlpha.Color
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

        ' Runs outside the Try, so the other sections still collapse even if seeding the picker
        ' failed.
        CerrarOtrosExpandersAbiertos(sender)
    End Sub

    ''' <summary>
    ''' Commits the picker's color to cdFullAlpha, which is the value the next opening reseeds from,
    ''' then closes the section.
    ''' </summary>
    Private Sub btFullAlphaAccept_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
        Try
            'si no se aceptan colores perdera el expander sin cambiar el dispositivo de exfull
            cdFullAlpha.Color = cpFullAlpha.SelectedColor
            exFullAlpha.IsExpanded = False

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Closes without touching cdFullAlpha, so the picker's edit is dropped when
    ''' exFullAlpha_Expanded reseeds the picker on the next opening.
    ''' </summary>
    Private Sub btFullAlphaCancel_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
        Try
            exFullAlpha.IsExpanded = False
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub
#End Region

#Region " - Segundo expander Pizarra Seleccion Marcadores Herramientas Fondo Color Cinta y Menus Principales - "

    ''' <summary>
    ''' Same open, accept and cancel pattern as the first section, with cpFullAlphaPizarraFondo as
    ''' the picker and cdFullAlphaPizarraFondo as the stored color.
    ''' </summary>
    Private Sub PizarraColorFondo_Expanded(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)

        Try

            'Recupero los colores del dispositivo exFullAlphaPizarraFondo

            Me.cpFullAlphaPizarraFondo.InitialColor = cdFullAlphaPizarraFondo.Color
            cpFullAlphaPizarraFondo.SelectedColor = cdFullAlphaPizarraFondo.Color
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

        CerrarOtrosExpandersAbiertos(sender)
    End Sub


    Private Sub btPizarraFondoAccept_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
        Try

            'si no se aceptan colores perdera el expander sin cambiar el dispositivo de PizarraColorFondo
            cdFullAlphaPizarraFondo.Color = cpFullAlphaPizarraFondo.SelectedColor
            ' Collapsing the section here does not raise Expanded, so the other sections keep
            ' their current state.
            PizarraColorFondo.IsExpanded = False
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub btPizarraFondoCancel_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
        Try
            ' Only closes the section. cdFullAlphaPizarraFondo keeps its accepted color and
            ' reseeds the picker on the next opening.
            PizarraColorFondo.IsExpanded = False
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
#End Region

#Region " - Tercer expander Fondo Documentaciones Color de Fondo - "

    'Fondo de colores

    Private Sub FondoDoc_Expanded(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
        ' Same pattern for the document background: cpFullAlphaFondoDoc is seeded from
        ' cdFullAlphaFondoDoc, then the other sections are collapsed.
        Try
            'Recupero los colores del dispositivo FondoDoc

            Me.cpFullAlphaFondoDoc.InitialColor = cdFullAlphaFondoDoc.Color
            cpFullAlphaFondoDoc.SelectedColor = cdFullAlphaFondoDoc.Color
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

        CerrarOtrosExpandersAbiertos(sender)
    End Sub


    Private Sub btFondoDocAccept_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
        Try
            'si no se aceptan colores perdera el expander sin cambiar el dispositivo de FondoDoc
            cdFullAlphaFondoDoc.Color = cpFullAlphaFondoDoc.SelectedColor
            FondoDoc.IsExpanded = False
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub


    Private Sub btFondoDocCancel_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
        Try
            FondoDoc.IsExpanded = False
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
#End Region

#Region " - Cuarto expander Fondo Documentaciones Color de Paneles Derecha Izquierda - "

    ' paneles laterales izq y derecho Haz /documentos

    Private Sub exPaneles_Expanded(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
        ' Same pattern for the side panels: cpPaneles is seeded from cdPaneles on every opening.
        Try
            'Recupero los colores del dispositivo exPaneles()
            Me.cpPaneles.InitialColor = cdPaneles.Color
            cpPaneles.SelectedColor = cdPaneles.Color
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

        CerrarOtrosExpandersAbiertos(sender)
    End Sub

    Private Sub btPanelesAccept_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
        Try
            'si no se aceptan colores perdera el expander sin cambiar el dispositivo de exPaneles
            cdPaneles.Color = cpPaneles.SelectedColor
            exPaneles.IsExpanded = False
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub


    Private Sub btPanelesCancel_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
        Try
            exPaneles.IsExpanded = False

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
#End Region
#Region " - Quinto expander Fondo Documentaciones Color de Fondo Mini Barra Estado- "

    Private Sub exFondoMini_Expanded(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
        ' Same pattern for cpFondoMini and cdFondoMini.
        Try
            'Recupero los colores del dispositivo exFondoMini()
            Me.cpFondoMini.InitialColor = cdFondoMini.Color
            cpFondoMini.SelectedColor = cdFondoMini.Color
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

        CerrarOtrosExpandersAbiertos(sender)
    End Sub

    Private Sub btFondoMiniAccept_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
        Try
            'si no se aceptan colores perdera el expander sin cambiar el dispositivo de exFondoMini
            cdFondoMini.Color = cpFondoMini.SelectedColor
            exFondoMini.IsExpanded = False
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub


    Private Sub btFondoMiniCancel_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
        Try
            exFondoMini.IsExpanded = False

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
#End Region

#Region " - Sexto expander Frente Barra Estado- "

    Private Sub FondoMarc_Expanded(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
        ' Same pattern for cpFullAlphaFondoMarc and cdFullAlphaFondoMarc.
        Try
            'Recupero los colores del dispositivo FondoMarc()

            Me.cpFullAlphaFondoMarc.InitialColor = cdFullAlphaFondoMarc.Color
            cpFullAlphaFondoMarc.SelectedColor = cdFullAlphaFondoMarc.Color
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

        CerrarOtrosExpandersAbiertos(sender)
    End Sub


    Private Sub btFondoMarcAccept_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
        Try
            'si no se aceptan colores perdera el expander sin cambiar el dispositivo de FondoMarc
            cdFullAlphaFondoMarc.Color = cpFullAlphaFondoMarc.SelectedColor
            FondoMarc.IsExpanded = False
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub


    Private Sub btFondoMarcCancel_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
        Try
            FondoMarc.IsExpanded = False
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
#End Region

#Region " - Botones Copiar y Pegar las opciones de color - "

    'Funcion para copiar los colores que tenga un dispositivo o control determinado.
    Private Sub cmdCopyColor_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)

        ' sender.Name is resolved at run time, so the handler reads the name of whichever control
        ' raised the click. The button name decides which picker's current SelectedColor is
        ' copied, and that color may not have been accepted yet.
        Try

            'Identificamos el control que ha iniciado la llamada para obtener los colores adecuados
            Dim nombreControl As String = sender.Name.ToString

            Select Case nombreControl
                Case "btFullAlphaCopy"
                    myColorCopiado = cpFullAlpha.SelectedColor
                Case "btPizarraFondoCopy"
                    myColorCopiado = cpFullAlphaPizarraFondo.SelectedColor
                Case "btFondoDocCopy"
                    myColorCopiado = cpFullAlphaFondoDoc.SelectedColor
                Case "btFondoDocFinalCopy"
                    myColorCopiado = cpFullAlphaFondoDocFinal.SelectedColor
                Case "btFrenteDocCopy"
                    myColorCopiado = cpFullAlphaFrenteDoc.SelectedColor
                Case "btPanelesCopy"
                    myColorCopiado = cpPaneles.SelectedColor
                Case "btFondoMarcCopy"
                    myColorCopiado = cpFullAlphaFondoMarc.SelectedColor
                Case "btFondoMiniCopy"
                    myColorCopiado = cpFondoMini.SelectedColor
                ' An unmatched name keeps the previously copied color, and the paste buttons are
                ' still repainted with it.
                Case Else
            End Select

            'Pintamos cada uno de los botones pegar con el color copiado
            btFullAlphaPaste.Background = New SolidColorBrush(myColorCopiado)
            ' Together with btFullAlphaPaste, each of the eight paste buttons is tinted with the
            ' copied color as a preview of what Paste would apply.
            btPizarraFondoPaste.Background = New SolidColorBrush(myColorCopiado)
            btPanelesPaste.Background = New SolidColorBrush(myColorCopiado)
            btFondoDocPaste.Background = New SolidColorBrush(myColorCopiado)
            btFondoDocFinalPaste.Background = New SolidColorBrush(myColorCopiado)
            btFondoMarcPaste.Background = New SolidColorBrush(myColorCopiado)
            btFondoMiniPaste.Background = New SolidColorBrush(myColorCopiado)
            btFrenteDocPaste.Background = New SolidColorBrush(myColorCopiado)

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub
    'Pegamos el color copiado en el control que ha lanzado el comando
    Private Sub cmdPegarColorExecuted(ByVal sender As Object, ByVal e As System.Windows.Input.ExecutedRoutedEventArgs)

        ' e.OriginalSource is the element that raised the command, so the paste button's own name
        ' selects the target picker. Only the picker's SelectedColor changes; the color reaches
        ' its cd element only when that section's Accept button is clicked.
        Dim nombreControl As String = e.OriginalSource.Name.ToString

        Select Case nombreControl
            Case "btFullAlphaPaste"
                cpFullAlpha.SelectedColor = myColorCopiado
            Case "btPizarraFondoPaste"
                cpFullAlphaPizarraFondo.SelectedColor = myColorCopiado
            Case "btFondoDocPaste"
                cpFullAlphaFondoDoc.SelectedColor = myColorCopiado
            Case "btFrenteDocPaste"
                cpFullAlphaFrenteDoc.SelectedColor = myColorCopiado
            Case "btFondoDocFinalPaste"
                cpFullAlphaFondoDocFinal.SelectedColor = myColorCopiado
            Case "btPanelesPaste"
                cpPaneles.SelectedColor = myColorCopiado
            Case "btFondoMarcPaste"
                cpFullAlphaFondoMarc.SelectedColor = myColorCopiado
            Case "btFondoMiniPaste"
                cpFondoMini.SelectedColor = myColorCopiado
            ' A command raised from an unlisted source changes nothing.
            Case Else
        End Select
    End Sub

    'Determine whether you can paste or not
    Private Sub cmdPegarColorCanExecute(ByVal sender As Object, ByVal e As System.Windows.Input.CanExecuteRoutedEventArgs)
        ' Paste is enabled only once myColorCopiado differs from the default Color value it starts
        ' as.
        If myColorCopiado = Nothing Then
            e.CanExecute = False
        Else
            e.CanExecute = True
        End If
    End Sub
#End Region

#Region " - Botonegra cancelar y Cancelar y Restablecer opciones de color por defecto - "

    Private Sub RetablecerOpcionesVentana_Click(ByVal sender As Object, ByVal e As RoutedEventArgs)

        ' Asks for confirmation, and answering No leaves every setting as it was.
        Dim _msgbox As MsgBoxResult = MsgBox(LocalizeResources.GetString(ResourceKeys.ntnOpcionesColoresCodeBehind_RestablecerOpcionesVentanaClick_MesgBoxEstaUsted), MsgBoxStyle.Question + MsgBoxStyle.YesNo, LocalizeResources.GetString(ResourceKeys.ntnOpcionesColoresCodeBehind_RestablecerOpcionesVentanaClick_MesgBoxDeseaContinuar))

        If _msgbox = MsgBoxResult.No Then
            Exit Sub
        Else
            'Restablecemos los valores por defecto.
            OpcionesColores.Default.Reset()

            'Colocamos el nuevo perfil de colores sobre el control respectivo
            perfilesColores.ObtenerDeConfiguracionActual()
            ' After Reset, the current profile name is read back from the restored configuration
            ' and selected in the combo.
            cmbPerfilesColores.SelectedItem = perfilesColores.NombrePerfil

            'Si ya existe el perfil en la lista cargamos los nuevos colores
            If perfilesColores.ExistePerfil(perfilesColores.NombrePerfil) Then
                ' An existing profile is reloaded from storage, and a missing one is saved from
                ' the current configuration, so the selected name ends up backed by a stored
                ' profile. Unlike btCargarPerfilColores_Click, neither branch copies profile
                ' colors onto the cd elements here.
                perfilesColores.CargarPerfil(perfilesColores.NombrePerfil, True)
            Else
                'Guardamos el nuevo perfil de colores
                perfilesColores.GuardarPerfilActual(perfilesColores.NombrePerfil, True)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Mirrors RetablecerOpcionesVentana_Click but calls Reload instead of Reset, which returns to
    ''' the last saved values rather than to the defaults.
    ''' </summary>
    Private Sub CancelarCambios_Click(ByVal sender As Object, ByVal e As RoutedEventArgs)
        'cerramos la ventana descartando los cambios. no se aplican. se recargan los cambios aceptados.

        Dim _msgbox As MsgBoxResult = MsgBox(LocalizeResources.GetString(ResourceKeys.ntnOpcionesColoresCodeBehind_CancelarCambiosClick_MsgBoxEstaUsted) + vbCr + LocalizeResources.GetString(ResourceKeys.ntnOpcionesColoresCodeBehind_CancelarCambiosClick_MsgBoxSeRestableceran), MsgBoxStyle.Question + MsgBoxStyle.YesNo, LocalizeResources.GetString(ResourceKeys.ntnOpcionesColoresCodeBehind_CancelarCambiosClick_MsgBoxDeseaContinuar))


        If _msgbox = MsgBoxResult.No Then
            Exit Sub
        Else
            'Recargamos los valores guardados.
            OpcionesColores.Default.Reload()

            'Colocamos el nuevo perfil de colores sobre el control respectivo
            perfilesColores.ObtenerDeConfiguracionActual()
            ' The combo is resynced to the profile name that the reloaded configuration reports.
            cmbPerfilesColores.SelectedItem = perfilesColores.NombrePerfil

            'Si ya existe el perfil en la lista cargamos los nuevos colores
            If perfilesColores.ExistePerfil(perfilesColores.NombrePerfil) Then
                perfilesColores.CargarPerfil(perfilesColores.NombrePerfil, True)
            Else
                'Guardamos el nuevo perfil de colores
                perfilesColores.GuardarPerfilActual(perfilesColores.NombrePerfil, True)
            End If
        End If

    End Sub

#End Region

#Region " - Implementaciones de Acepto y Cancelar dentro de Expanders no asociados directamente a control como los internos del ColorPicker - "

    ''' <summary>
    ''' Same open pattern for the document foreground: cpFullAlphaFrenteDoc is seeded from
    ''' cdFullAlphaFrenteDoc.
    ''' </summary>
    Private Sub FrenteDoc_Expanded(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
        Try
            'Recupero los colores del dispositivo FrenteDoc()
            Me.cpFullAlphaFrenteDoc.InitialColor = cdFullAlphaFrenteDoc.Color
            cpFullAlphaFrenteDoc.SelectedColor = cdFullAlphaFrenteDoc.Color
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

        CerrarOtrosExpandersAbiertos(sender)
    End Sub

    Private Sub btFrenteDocAccept_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
        Try
            'si no se aceptan colores perdera el expander sin cambiar el dispositivo de FrenteDoc
            cdFullAlphaFrenteDoc.Color = cpFullAlphaFrenteDoc.SelectedColor
            FrenteDoc.IsExpanded = False
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub


    Private Sub btFrenteDocCancel_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
        Try
            FrenteDoc.IsExpanded = False
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Commits the picker's color to cdFullAlpha FondoDocFinal's element, cdFullAlphaFondoDocFinal,
    ''' and closes the section. Without Accept, the picker's edit is lost at the next opening.
    ''' </summary>
    Private Sub btFondoDocFinalAccept_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
        Try
            'si no se aceptan colores perdera el expander sin cambiar el dispositivo de FondoDocFinal
            cdFullAlphaFondoDocFinal.Color = cpFullAlphaFondoDocFinal.SelectedColor
            FondoDocFinal.IsExpanded = False
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Seeds cpFullAlphaFondoDocFinal from cdFullAlphaFondoDocFinal, then collapses the other
    ''' sections.
    ''' </summary>
    Private Sub FondoDocFinal_Expanded(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
        Try
            'Recupero los colores del dispositivo FondoDocFinal()

            Me.cpFullAlphaFondoDocFinal.InitialColor = cdFullAlphaFondoDocFinal.Color
            cpFullAlphaFondoDocFinal.SelectedColor = cdFullAlphaFondoDocFinal.Color
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

        CerrarOtrosExpandersAbiertos(sender)
    End Sub

    Private Sub btFondoDocFinalCancel_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
        Try
            FondoDocFinal.IsExpanded = False
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' A single handler serves all eight quick-pick lists. The selected item's Name is parsed by
    ''' BrushConverter, which accepts color names and hex forms, and the resulting color goes to the
    ''' picker paired with the sending list.
    ''' </summary>
    Private Sub lb_SelectionChanged(ByVal sender As System.Object, _
                       ByVal e As System.Windows.Controls.SelectionChangedEventArgs) _
                       Handles lbFullAlpha.SelectionChanged, lbFullAlphaPizarraFondo.SelectionChanged, _
                       lbPaneles.SelectionChanged, lbFullAlphaFondoDocFinal.SelectionChanged, _
                       lbFullAlphaFrenteDoc.SelectionChanged, lbFullAlphaFondoDoc.SelectionChanged, _
                       lbFondoMini.SelectionChanged, lbFullAlphaFondoMarc.SelectionChanged

        'truco por la red: BrushConverter 
        Dim converter As New BrushConverter
        ' For example, an item named "Red" converts to a SolidColorBrush whose Color is A=255,
        ' R=255, G=0, B=0. Only the picker changes, so the section's Accept still has to commit
        ' the color.
        Dim myColor As Color = DirectCast(converter.ConvertFromString(sender.SelectedValue.Name), SolidColorBrush).Color

        ' Lists are matched by identity, so each list updates only its own picker, and a sender
        ' that is not listed changes nothing.
        If sender.Equals(lbFullAlpha) Then
            'Establecemos el color seleccionado.
            cpFullAlpha.SelectedColor = myColor
        ElseIf sender.Equals(lbFullAlphaPizarraFondo) Then
            cpFullAlphaPizarraFondo.SelectedColor = myColor
        ElseIf sender.Equals(lbPaneles) Then
            cpPaneles.SelectedColor = myColor
        ElseIf sender.Equals(lbFullAlphaFondoDocFinal) Then
            cpFullAlphaFondoDocFinal.SelectedColor = myColor
        ElseIf sender.Equals(lbFullAlphaFrenteDoc) Then
            cpFullAlphaFrenteDoc.SelectedColor = myColor
        ElseIf sender.Equals(lbFullAlphaFondoDoc) Then
            cpFullAlphaFondoDoc.SelectedColor = myColor
        ElseIf sender.Equals(lbFondoMini) Then
            cpFondoMini.SelectedColor = myColor
        ElseIf sender.Equals(lbFullAlphaFondoMarc) Then
            cpFullAlphaFondoMarc.SelectedColor = myColor
        End If
    End Sub


#End Region

#Region " - Control de los botones de perfiles de colores - "

    ''' <summary>
    ''' Loads the chosen profile and, on success, converts each of its eight stored color strings
    ''' into a Color and writes it to the matching cd element. The next opening of each section then
    ''' shows the profile's color.
    ''' </summary>
    Private Sub btCargarPerfilColores_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        'Cargamos un perfil de colores

        'Comprobamos que el cmb no está vacío.
        If cmbPerfilesColores.SelectedItem Is Nothing Then
            ' With nothing selected, the load stops after a warning and no color changes.
            MsgBox(LocalizeResources.GetString(ResourceKeys.ntnOpcionesColoresCodeBehind_btCargarPerfilColoresClick_MesgBoxNohaSelec), MsgBoxStyle.Exclamation, LocalizeResources.GetString(ResourceKeys.ntnOpcionesColoresCodeBehind_btCargarPerfilColoresClick_MesgBoxPerfilNo))
            Exit Sub
        End If

        ' On a False result no element is touched, so the previously accepted colors remain.
        If perfilesColores.CargarPerfil(cmbPerfilesColores.SelectedItem, True) = True Then
            'Si todo ha ido correctamente, pasamos los valores al control de colores
            Dim converter As New BrushConverter
            'Recogemos los nuevos valores de color y establecemos los controles
            'Pasamos los colores cargados al control de color

            Dim myColor As Color = DirectCast(converter.ConvertFromString(perfilesColores.Color_BackGorund_Cinta), SolidColorBrush).Color
            cdFullAlpha.Color = myColor

            ' Each string goes through BrushConverter as in lb_SelectionChanged. For example,
            ' "#FF336699" gives A=255, R=51, G=102, B=153.
            myColor = DirectCast(converter.ConvertFromString(perfilesColores.Color_ForeGorund_Cinta), SolidColorBrush).Color
            cdFullAlphaPizarraFondo.Color = myColor

            myColor = DirectCast(converter.ConvertFromString(perfilesColores.Color_BackGorund_PanelDoc), SolidColorBrush).Color
            cdPaneles.Color = myColor

            myColor = DirectCast(converter.ConvertFromString(perfilesColores.Color_BackGorund_PanelDocFinal), SolidColorBrush).Color
            cdFullAlphaFondoDocFinal.Color = myColor

            ' The pairing between profile properties and elements is fixed here. For example,
            ' Color_ForeGorund_Cinta feeds cdFullAlphaPizarraFondo and Color_BackGorund_Paneles
            ' feeds cdFullAlphaFondoDoc.
            myColor = DirectCast(converter.ConvertFromString(perfilesColores.Color_BackGorund_Paneles), SolidColorBrush).Color
            cdFullAlphaFondoDoc.Color = myColor

            myColor = DirectCast(converter.ConvertFromString(perfilesColores.Color_BackGorund_Pie), SolidColorBrush).Color
            cdFondoMini.Color = myColor

            myColor = DirectCast(converter.ConvertFromString(perfilesColores.Color_ForeGorund_PanelDoc), SolidColorBrush).Color
            cdFullAlphaFrenteDoc.Color = myColor

            myColor = DirectCast(converter.ConvertFromString(perfilesColores.Color_ForeGorund_Pie), SolidColorBrush).Color
            cdFullAlphaFondoMarc.Color = myColor

        End If
    End Sub

    ''' <summary>
    ''' Uses the combo's Text rather than SelectedItem, so typing a new name creates a new profile.
    ''' An empty text stops with a warning.
    ''' </summary>
    Private Sub btGuardarPerfilColores_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        'Guardamos el perfil de colores.

        'Comprobamos que se ha escrito un valor en el cmb
        If String.IsNullOrEmpty(cmbPerfilesColores.Text) Then
            MsgBox(LocalizeResources.GetString(ResourceKeys.ntnOpcionesColoresCodeBehind_btGuardarPerfilColoresClick_MsgBoxDebeSeleccionar), MsgBoxStyle.Exclamation, LocalizeResources.GetString(ResourceKeys.ntnOpcionesColoresCodeBehind_btGuardarPerfilColoresClick_MsgBoxPerfilNoSeleccionado))
            Exit Sub
        End If

        ' On success the list is reloaded so a new name appears in it, then the saved profile's
        ' name is selected.
        If perfilesColores.GuardarPerfilActual(cmbPerfilesColores.Text, True) = True Then
            cmbPerfilesColores.ItemsSource = perfilesColores.ObtenerListaPerfiles
            cmbPerfilesColores.SelectedItem = perfilesColores.NombrePerfil
            MsgBox(LocalizeResources.GetString(ResourceKeys.ntnOpcionesColoresCodeBehind_btGuardarPerfilColoresClick_MsgBoxelPerfil), MsgBoxStyle.Information, LocalizeResources.GetString(ResourceKeys.ntnOpcionesColoresCodeBehind_btGuardarPerfilColoresClick_MsgBoxPerfilGuardado))
        End If
    End Sub

    ''' <summary>
    ''' Deletes the profile named by the combo's Text. An empty text stops with a warning before
    ''' anything is removed.
    ''' </summary>
    Private Sub btEliminarPerfilColores_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        'Eliminamos el perfil accedido desde el cmb

        'Comprobamos que se ha escrito un valor en el cmb
        If String.IsNullOrEmpty(cmbPerfilesColores.Text) Then
            MsgBox(LocalizeResources.GetString(ResourceKeys.ntnOpcionesColoresCodeBehind_btEliminarPerfilColores_MsgBoxNoSeHa), MsgBoxStyle.Exclamation, LocalizeResources.GetString(ResourceKeys.ntnOpcionesColoresCodeBehind_btEliminarPerfilColores_MsgBoxPerfilNo))
            Exit Sub
        End If

        ' On success the list is rebuilt and the selection cleared, because the deleted name is no
        ' longer among the items.
        If perfilesColores.EliminarPerfil(cmbPerfilesColores.Text, True) = True Then
            'Refrescamos el contenido del cmb
            cmbPerfilesColores.ItemsSource = perfilesColores.ObtenerListaPerfiles
            cmbPerfilesColores.SelectedItem = Nothing
        End If
    End Sub


#End Region

#Region " - Control del label tooltip personalizado para el botón config - "

    ''' <summary>
    ''' Shows a custom hint label while the pointer is over the reset button.
    ''' </summary>
    Private Sub RetablecerOpcionesColores_MouseEnter(ByVal sender As Object, ByVal e As System.Windows.Input.MouseEventArgs)
        lblConfig.Visibility = Windows.Visibility.Visible
    End Sub

    Private Sub RetablecerOpcionesColores_MouseLeave(ByVal sender As Object, ByVal e As System.Windows.Input.MouseEventArgs)
        ' Hidden rather than Collapsed keeps the label's layout space, so the surrounding controls
        ' do not shift when it disappears.
        lblConfig.Visibility = Windows.Visibility.Hidden
    End Sub

    ''' <summary>
    ''' Same hint behavior for the discard button, using lblDescartar.
    ''' </summary>
    Private Sub CancelarCambios_MouseEnter(ByVal sender As Object, ByVal e As System.Windows.Input.MouseEventArgs)
        lblDescartar.Visibility = Windows.Visibility.Visible
    End Sub

    Private Sub CancelarCambios_MouseLeave(ByVal sender As Object, ByVal e As System.Windows.Input.MouseEventArgs)
        lblDescartar.Visibility = Windows.Visibility.Hidden
    End Sub

#End Region

#Region " - Movimiento Panel Titulo - "

    Private Sub pnlTitulo_MouseLeftButtonDown(ByVal sender As System.Object, ByVal e As System.Windows.Input.MouseButtonEventArgs)
        ' Window.GetWindow finds the window hosting this panel, so the title panel can drag it.
        ' DragMove works only while the left button is held, which this MouseLeftButtonDown
        ' handler guarantees.
        Dim ventana As Window = Window.GetWindow(Me)
        ventana.DragMove()
    End Sub

    Private Sub pnlTitulo_MouseEnter(ByVal sender As Object, ByVal e As System.Windows.Input.MouseEventArgs)

    End Sub

    Private Sub pnlTitulo_MouseLeave(ByVal sender As Object, ByVal e As System.Windows.Input.MouseEventArgs)

    End Sub

#End Region

#End Region


End Class

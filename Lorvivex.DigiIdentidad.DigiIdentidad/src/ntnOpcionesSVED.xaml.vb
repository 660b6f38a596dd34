' Sets up a WPF options panel whose controls are usable only when the identity scanning state
' reports it is activated. Each time the control loads, that state is checked and the info panel
' and three action controls are toggled together. Button clicks hand off to a new
' ValidarFoxIdHelper, and Cancel reloads the shared OpcionesSVED.Default instance. Hover handlers
' show and hide hint labels, and the title panel lets the user drag the host window.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media.Animation
Imports Lorvivex.DigiIdentidad.EscanearIdentidad

Partial Public Class ntnOpcionesSVED

    Inherits System.Windows.Controls.UserControl

    Sub New()

        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Runs on every Loaded event, so the activation check repeats whenever the control is added
    ''' back to the visual tree.
    ''' </summary>
    Private Sub OnLoad() Handles Me.Loaded

        Dim estado As New EstadoEscanIdentidad

        If estado.EstaActivado = False Then
            'no va
            pnlInfo.Visibility = Visibility.Visible
            chkActivarSVED.IsEnabled = False
            btnAbrirDiccionarios.IsEnabled = False
            btnWEBFoxId.IsEnabled = False

            ' Leaving early skips the enable block below, so all three controls stay disabled.
            Exit Sub
        End If

        ' Both branches set the same four properties, so no earlier load's state carries over.
        pnlInfo.Visibility = Visibility.Collapsed
        chkActivarSVED.IsEnabled = True
        btnAbrirDiccionarios.IsEnabled = True
        btnWEBFoxId.IsEnabled = True

    End Sub

    Private Sub CancelarCambios_Click(sender As System.Object, e As System.Windows.RoutedEventArgs)

        ' Discards pending edits by reloading the shared settings instance; nothing else in this
        ' control is reset.
        OpcionesSVED.Default.Reload()


    End Sub

    Private Sub btnAbrirDiccionarios_Click(sender As System.Object, e As System.Windows.RoutedEventArgs)

        ' A fresh helper is made per click, so no helper state carries between clicks.
        Dim identidad As New ValidarFoxIdHelper
        identidad.AbirSoloMYAPP()

    End Sub

    Private Sub chkNoUsarDiccionarios_Checked(sender As System.Object, e As System.Windows.RoutedEventArgs)

    End Sub

    Private Sub chkNoUsarDiccionarios_Unchecked(sender As System.Object, e As System.Windows.RoutedEventArgs)

    End Sub


    Private Sub btnAbrirDiccionarios_MouseEnter(sender As System.Object, e As System.Windows.Input.MouseEventArgs)

        lblAbrirDiccionarios.Visibility = System.Windows.Visibility.Visible

    End Sub

    Private Sub btnAbrirDiccionarios_MouseLeave(sender As System.Object, e As System.Windows.Input.MouseEventArgs)

        ' Hidden rather than Collapsed keeps the label's layout space, so the layout does not
        ' shift on hover.
        lblAbrirDiccionarios.Visibility = System.Windows.Visibility.Hidden

    End Sub

    Private Sub btnCancelCambios_MouseEnter(sender As System.Object, e As System.Windows.Input.MouseEventArgs)

        lblDescartar.Visibility = System.Windows.Visibility.Visible

    End Sub


    Private Sub btnCancelCambios_MouseLeave(sender As System.Object, e As System.Windows.Input.MouseEventArgs)

        lblDescartar.Visibility = System.Windows.Visibility.Hidden

    End Sub

    Private Sub pnlTitulo_MouseLeftButtonDown(sender As System.Object, e As System.Windows.Input.MouseButtonEventArgs)

        ' DragMove requires the left button to be down, which this event guarantees; GetWindow
        ' returns Nothing if the control is not hosted in a Window.
        Window.GetWindow(Me).DragMove()


    End Sub

    Private Sub pnlTitulo_MouseEnter(sender As System.Object, e As System.Windows.Input.MouseEventArgs)



    End Sub

    Private Sub pnlTitulo_MouseLeave(sender As System.Object, e As System.Windows.Input.MouseEventArgs)



    End Sub


    Private Sub btnWEBFoxId_Click(sender As System.Object, e As System.Windows.RoutedEventArgs)
        Dim identidad As New ValidarFoxIdHelper
        identidad.AbirURLUSerSVEDMYAPP()
    End Sub
End Class

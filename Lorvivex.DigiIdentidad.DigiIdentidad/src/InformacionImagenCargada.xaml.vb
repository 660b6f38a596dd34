' Displays a dialog with details of a loaded image, bound to the VisorImagenesInfo given to the
' constructor. The constructor sets that object as data context, then collapses grid rows that do
' not apply: the resolution and scale rows for PDF formats, and each path row whose path is blank.
' Two buttons copy a path to the clipboard and show a confirmation text.
Imports System.Windows

Public Class InformacionImagenCargada
    Inherits Window

    Friend Property InformacionImagen As VisorImagenesInfo
    Property ModoPDF As Boolean = False

    ''' <summary>
    ''' Leaves the data context unset and every row visible.
    ''' </summary>
    Friend Sub New()
        InitializeComponent()
    End Sub

    Friend Sub New(P_InformacionImagen As VisorImagenesInfo)
        InitializeComponent()
        Me.InformacionImagen = P_InformacionImagen
        Me.DataContext = InformacionImagen
        SeleccionarModo()
        EsconderRutas()
    End Sub

    Private Sub BtnAceptar_Click(sender As Object, e As RoutedEventArgs) Handles BtnAceptar.Click
        Me.DialogResult = True
        Me.Close()
    End Sub

    Private Sub CopiarPath1AlPortapapeles_Click(sender As Object, e As RoutedEventArgs) Handles CopiarPath1AlPortapapeles.Click
        Clipboard.SetText(txtPath.Text)
        textoCopiarPortapapeles.Visibility = Windows.Visibility.Visible
    End Sub

    Private Sub CopiarPath2AlPortapapeles_Click(sender As Object, e As RoutedEventArgs) Handles CopiarPath2AlPortapapeles.Click
        Clipboard.SetText(txtPath2.Text)
        textoCopiarPortapapeles.Visibility = Windows.Visibility.Visible
    End Sub

    Private Sub SeleccionarModo()
        ' Matching is by substring after upper-casing, so "Pdf" or "PDF/A" both count; Formato
        ' must not be Nothing.
        If InformacionImagen.Formato.ToUpper.Contains("PDF") Then
            ModoPDF = True
            FilaResolucion.Height = New GridLength(0)
            FilaEscala.Height = New GridLength(0)
        End If
    End Sub

    Private Sub EsconderRutas()
        ' A path of only spaces trims to empty and also hides its row.
        If IsNothing(InformacionImagen.RutaAnverso) OrElse InformacionImagen.RutaAnverso.Trim = String.Empty Then
            FilaAnverso.Height = New GridLength(0)
        End If
        If IsNothing(InformacionImagen.RutaReverso) OrElse InformacionImagen.RutaReverso.Trim = String.Empty Then
            FilaReverso.Height = New GridLength(0)
        End If
    End Sub

End Class

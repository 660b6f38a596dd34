' Compares the stored images of an identity document with the new ones side by side, so the user
' can decide how to handle a duplicate. The constructor loads up to four images, each one only if
' its path exists. A button flips both panes between front and back. Overwrite and Rename record
' the choice in seleccionUsuario and close the window, so the caller reads that property after the
' window closes.
Imports System.Windows.Interop.Imaging
Imports System.Windows.Media.Imaging
Imports Lorvivex.DigiIdentidad.Core
Imports Lorvivex.DigiIdentidad.Repositorio

Public Class SeleccionarDuplicados

    ''' <summary>
    ''' Set only by the overwrite and rename buttons. Any other way of closing leaves its initial
    ''' value.
    ''' </summary>
    Public Property seleccionUsuario As Repositorio.Repositorio.ComportamientoExisteImagen
    Dim currentDoc As ntnDocumentoIdentidad
    Dim rutaExistenteAnverso As String
    Dim rutaExistenteReverso As String
    Dim ExistenteAnverso As System.Windows.Media.ImageSource
    Dim ExistenteReverso As System.Windows.Media.ImageSource
    Dim Reverso As System.Windows.Media.ImageSource
    Dim Anverso As System.Windows.Media.ImageSource
    ''' <summary>
    ''' True while the panes show the front images. It flips on every toggle, even when no image
    ''' changed.
    ''' </summary>
    Dim ViendoAnverso As Boolean

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' An image whose path is empty or whose file does not exist stays Nothing. Its pane then keeps
    ''' whatever it showed before.
    ''' </summary>
    Public Sub New(ByVal currentDoc As ntnDocumentoIdentidad, ByVal rutaExistenteAnverso As String, ByVal rutaExistenteReverso As String)
        InitializeComponent()
        Me.currentDoc = currentDoc
        Me.rutaExistenteAnverso = rutaExistenteAnverso
        Me.rutaExistenteReverso = rutaExistenteReverso
        If (Not String.IsNullOrEmpty(rutaExistenteAnverso) AndAlso System.IO.File.Exists(rutaExistenteAnverso)) Then
            ExistenteAnverso = GetSource(rutaExistenteAnverso)
        End If

        If (Not String.IsNullOrEmpty(rutaExistenteReverso) AndAlso System.IO.File.Exists(rutaExistenteReverso)) Then
            ExistenteReverso = GetSource(rutaExistenteReverso)
        End If

        If (Not String.IsNullOrEmpty(currentDoc.RutaImagenAnverso) AndAlso System.IO.File.Exists(currentDoc.RutaImagenAnverso)) Then
            Anverso = GetSource(currentDoc.RutaImagenAnverso)
        End If

        If (Not String.IsNullOrEmpty(currentDoc.RutaImagenReverso) AndAlso System.IO.File.Exists(currentDoc.RutaImagenReverso)) Then
            Reverso = GetSource(currentDoc.RutaImagenReverso)
        End If

        If (Not IsNothing(ExistenteAnverso)) Then
            Existente.Source = ExistenteAnverso
        End If
        If (Not IsNothing(Anverso)) Then
            Nueva.Source = Anverso
        End If
        ViendoAnverso = True
    End Sub

    Private Sub StackPanel_MouseLeftButtonDown(ByVal sender As System.Object, ByVal e As System.Windows.Input.MouseButtonEventArgs)
        ' Lets the user drag the window from the panel. DragMove needs the left button held down,
        ' which this handler guarantees.
        Me.DragMove()
    End Sub
    Private Sub StackPanel_MouseEnter(ByVal sender As System.Object, ByVal e As System.Windows.Input.MouseEventArgs)
        Me.Cursor = System.Windows.Input.Cursors.SizeAll
    End Sub

    Private Sub StackPanel_MouseLeave(ByVal sender As System.Object, ByVal e As System.Windows.Input.MouseEventArgs)
        Me.Cursor = System.Windows.Input.Cursors.Arrow
    End Sub

    ''' <summary>
    ''' When the face being switched to has no image, that pane keeps showing the previous face
    ''' while the other pane changes. For example, with no stored back image, the left pane stays on
    ''' the front after the flip.
    ''' </summary>
    Private Sub VerOtraCara_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        If (ViendoAnverso) Then
            If (Not IsNothing(ExistenteReverso)) Then
                Existente.Source = ExistenteReverso
            End If
            If (Not IsNothing(Reverso)) Then
                Nueva.Source = Reverso
            End If
        Else
            If (Not IsNothing(ExistenteAnverso)) Then
                Existente.Source = ExistenteAnverso
            End If
            If (Not IsNothing(Anverso)) Then
                Nueva.Source = Anverso
            End If
        End If
        ViendoAnverso = Not (ViendoAnverso)
    End Sub

    Private Sub Sobrescribir_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        seleccionUsuario = Repositorio.Repositorio.ComportamientoExisteImagen.Borrar
        Me.Close()
    End Sub

    Private Sub Renombrar_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        seleccionUsuario = Repositorio.Repositorio.ComportamientoExisteImagen.Renombrar
        Me.Close()
    End Sub

    Private Sub Cancelar_Click(sender As System.Object, e As System.Windows.RoutedEventArgs)

    End Sub

    ''' <summary>
    ''' OnLoad reads the whole image into memory during EndInit, so the file is not held open
    ''' afterwards and can be replaced or renamed. New Uri needs an absolute path and throws on a
    ''' relative one.
    ''' </summary>
    Private Function GetSource(ByVal Path As String) As System.Windows.Media.ImageSource
        Dim image As BitmapImage = New BitmapImage()
        image.BeginInit()
        image.CacheOption = BitmapCacheOption.OnLoad
        image.UriSource = New Uri(Path)
        image.EndInit()
        Return image
    End Function

End Class

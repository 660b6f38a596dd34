' Shows front and back image details in a control bound through DataContext to a
' VisorImagenesInfo. ActualizarInformacionImagen swaps in new details and rebinds them, then hides
' the control, the resolution row or the dimensions label where their values are empty.
' LimpiarInformacionImagen blanks both paths and hides the control. Clone builds a new control fed
' with the same details.
Imports Lorvivex.DigiIdentidad.Integracion
Imports Lorvivex.DigiIdentidad.Core

''' <summary>
''' Interaction logic for UsrCtrlImagenInfo.xaml
''' </summary>
Partial Public Class UsrCtrlImagenInfo
    Implements ICloneable

#Region "Propiedades"
    Friend Property InformacionImagen As New VisorImagenesInfo

#End Region

#Region "Subs y funciones"
    Public Sub New()
        ' Llamada necesaria al diseñador.
        Me.DataContext = Me.InformacionImagen
        Me.Visibility = Windows.Visibility.Hidden
        InitializeComponent()
    End Sub

    Friend Sub ActualizarInformacionImagen(ByVal ImagenInfo As VisorImagenesInfo)
        Me.InformacionImagen = ImagenInfo
        ' DataContext is set again so the bindings follow the new object.
        Me.DataContext = Me.InformacionImagen
        If String.IsNullOrEmpty(Me.InformacionImagen.RutaAnverso) AndAlso String.IsNullOrEmpty(Me.InformacionImagen.RutaReverso) Then
            Me.Visibility = Windows.Visibility.Hidden
        Else
            Me.Visibility = Windows.Visibility.Visible
        End If
        ' The row collapses to zero height only when both values are empty.
        If Me.InformacionImagen.Resolucion = String.Empty And Me.InformacionImagen.Dimensionescm = String.Empty Then
            Me.FilaResolucion.Height = New GridLength(0.0)
        Else
            Me.FilaResolucion.Height = New GridLength(1.0, GridUnitType.Star)
        End If
        If Me.InformacionImagen.Dimensiones = String.Empty Then
            lblDimsTitle.Visibility = System.Windows.Visibility.Hidden
        Else
            lblDimsTitle.Visibility = System.Windows.Visibility.Visible
        End If
    End Sub

    Friend Sub LimpiarInformacionImagen()
        Me.InformacionImagen.RutaAnverso = String.Empty
        Me.InformacionImagen.RutaReverso = String.Empty
        Me.Visibility = Windows.Visibility.Hidden
    End Sub

    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim nuevo As New UsrCtrlImagenInfo
        ' The clone shares this VisorImagenesInfo instance rather than a copy of it.
        nuevo.ActualizarInformacionImagen(Me.InformacionImagen)
        Return nuevo
    End Function

#End Region

End Class

''' <summary>
''' Code-behind for a WPF user control with five warning images; each Cambiar method shows or
''' collapses one image from a Boolean, and EsconderTodo and MostrarTodo call all five to set them
''' together.
''' </summary>
Public Class UsrCtrlAvisos

    Friend Sub CambiarEstadoAvisoMenor(ByVal Mostrar As Boolean)
        ' Collapsed, unlike Hidden, frees the image's layout space so the other warnings close the
        ' gap; IIf returns Object, converted to Visibility on assignment.
        Me.ImgMenorDeEdad.Visibility = IIf(Mostrar, Visibility.Visible, Visibility.Collapsed)
    End Sub

    Friend Sub CambiarEstadoAvisoCaducado(ByVal Mostrar As Boolean)
        Me.ImgCaducado.Visibility = IIf(Mostrar, Visibility.Visible, Visibility.Collapsed)
    End Sub

    Friend Sub CambiarEstadoAvisoPermanente(ByVal Mostrar As Boolean)
        Me.ImgPermanente.Visibility = IIf(Mostrar, Visibility.Visible, Visibility.Collapsed)
    End Sub

    Friend Sub CambiarEstadoAvisoRotado180(ByVal Mostrar As Boolean)
        Me.ImgRotado180.Visibility = IIf(Mostrar, Visibility.Visible, Visibility.Collapsed)
    End Sub

    Friend Sub CambiarEstadoAvisoCarasAlternadas(ByVal Mostrar As Boolean)
        Me.ImgAlternarCaras.Visibility = IIf(Mostrar, Visibility.Visible, Visibility.Collapsed)
    End Sub

    ''' <summary>
    ''' All five images end collapsed whatever their prior state; repeated calls change nothing
    ''' further.
    ''' </summary>
    Friend Sub EsconderTodo()
        CambiarEstadoAvisoMenor(False)
        CambiarEstadoAvisoCaducado(False)
        CambiarEstadoAvisoPermanente(False)
        CambiarEstadoAvisoRotado180(False)
        CambiarEstadoAvisoCarasAlternadas(False)
    End Sub

    Friend Sub MostrarTodo()
        CambiarEstadoAvisoMenor(True)
        CambiarEstadoAvisoCaducado(True)
        CambiarEstadoAvisoPermanente(True)
        CambiarEstadoAvisoRotado180(True)
        CambiarEstadoAvisoCarasAlternadas(True)
    End Sub

End Class

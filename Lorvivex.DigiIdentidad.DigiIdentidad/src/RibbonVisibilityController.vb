' Switches the main window's ribbon between an acknowledgement-of-receipt layout and an
' identity-document layout. Both public methods go through one private helper. The helper gives a
' fixed set of ribbon controls the requested visibility and gives BtnHacerOMR and
' btnProcesarDudosos the opposite. Identity mode then sets btnProcesarDudosos from its flag.
Imports System.Windows

Public Class RibbonVisibilityController
    Private Sub ChangeVisibilityControlsNotUsedInAcuseRecibo(ventana As Main, visibilityValue As Visibility)
        Dim ribbonElements As New List(Of UIElement) From {
            ventana.RibbonGroupArchivo,
            ventana.RibbonGroupDigitalizar,
            ventana.cmdAlternarCaras,
            ventana.BtnHacerOCR,
            ventana.RibbonButtonDiccionarios,
            ventana.Ver,
            ventana.RibbonTabEditar
        }

        Dim ribbonElementsOmr As New List(Of UIElement) From {ventana.BtnHacerOMR, ventana.btnProcesarDudosos}
        For Each ribbonElement In ribbonElements
            If ribbonElement.Visibility <> visibilityValue Then ribbonElement.Visibility = visibilityValue
        Next

        ' Any value other than Visible, such as Hidden, also makes the two OMR buttons Visible.
        Dim omrValue As Visibility = If(visibilityValue = Visibility.Visible, Visibility.Collapsed, Visibility.Visible)
        For Each ribbonElementOmr In ribbonElementsOmr
            If ribbonElementOmr.Visibility <> omrValue Then ribbonElementOmr.Visibility = omrValue
        Next
    End Sub

    Public Sub ConfigurarParaAcuseRecibo(Ventana As Main)
        ChangeVisibilityControlsNotUsedInAcuseRecibo(Ventana, Visibility.Collapsed)
    End Sub

    Public Sub ConfigurarParaDocumentosIdentidad(Ventana As Main, Optional MostrarBtnDudosos As Boolean = False)
        ChangeVisibilityControlsNotUsedInAcuseRecibo(Ventana, Visibility.Visible)
        ' This runs after the helper has collapsed the button, so the flag alone decides whether
        ' it shows.
        If Not MostrarBtnDudosos Then
            Ventana.btnProcesarDudosos.Visibility = Visibility.Collapsed
        Else
            Ventana.btnProcesarDudosos.Visibility = Visibility.Visible

        End If
    End Sub


End Class

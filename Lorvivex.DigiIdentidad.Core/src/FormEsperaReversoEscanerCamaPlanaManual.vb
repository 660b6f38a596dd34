Friend Class FormEsperaReversoEscanerCamaPlanaManual

    ''' <summary>
    ''' Label is reparented onto the image so its transparent background shows it.
    ''' </summary>
    Public Sub New()

        ' Llamada necesaria para el diseñador.
        InitializeComponent()

        ' Agregue cualquier inicialización después de la llamada a InitializeComponent().
        lbMensaje.Parent = PBImage
    End Sub

    Private Sub BtnAceptar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnAceptar.Click
        Me.Close()
    End Sub
End Class

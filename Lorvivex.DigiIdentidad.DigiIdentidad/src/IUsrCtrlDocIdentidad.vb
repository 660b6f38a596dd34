''' <summary>
''' The document editor as FactoriaUserControls hands it out: highlighting of its fields.
''' </summary>
Public Interface IUsrCtrlDocIdentidad
    Sub ResaltarCampo(ByVal Campo As IHighligh)
    Sub EliminarResaltoCampo(ByVal Campo As IHighligh)
    Function EstaResaltado(ByVal Campo As IHighligh) As Boolean
End Interface

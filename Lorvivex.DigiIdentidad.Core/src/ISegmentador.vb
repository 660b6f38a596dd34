''' <summary>
''' Splits the back of a DNI image (an image handle of the imaging component) into the quadrants
''' whose text is read. Segmentador_DNI_CaraB and Segmentador_eDNI_CaraB are the classes behind it.
''' </summary>
Friend Interface ISegmentador

    Property PunteroAImagen As Integer
    Function Segmentar() As List(Of Cuadrante)
    Sub SetImage(ByVal PtrImage As Integer)

End Interface

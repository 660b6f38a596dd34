''' <summary>
''' For the A6 template, the constructor stores the mark rectangle (57, 982, 119×34) and centres a
''' 4×5 cm search area on it at 300 DPI. The sizes round to 472×591, then left −120 and top 704
''' follow, with halves rounding to even.
''' </summary>
Friend Class Class_ZonasPlantillasPasaporteA6
    Public m_ROILeft As Integer
    Public m_ROITop As Integer
    Public m_ROIWidth As Integer
    Public m_ROIHeight As Integer

    Dim AnchoBusqueda As Integer
    Dim AltoBusqueda As Integer
    Public m_AnchorLeft As Integer
    Public m_AnchorTop As Integer
    Public m_AnchorWidth As Integer
    Public m_AnchorHeight As Integer
    Private Const ResolucionDPI As Integer = 300
    Public Sub New()
        'coordenadas anchor
        m_AnchorLeft = 57
        m_AnchorTop = 982
        m_AnchorWidth = 119
        m_AnchorHeight = 34
        'Ancho de la zona de busqueda
        AnchoBusqueda = 4
        'Alto de la zona de busqueda
        AltoBusqueda = 5

        m_ROIWidth = AnchoBusqueda / 2.54 * ResolucionDPI
        m_ROIHeight = AltoBusqueda / 2.54 * ResolucionDPI

        m_ROILeft = m_AnchorLeft + (m_AnchorWidth / 2) - (m_ROIWidth / 2)
        m_ROITop = m_AnchorTop + (m_AnchorHeight / 2) - (m_ROIHeight / 2)
    End Sub
End Class

''' <summary>
''' The constructor records where to look for the reference mark of the A5 template: the mark's own
''' rectangle (90, 1863, 123×39) and a 3×4 cm search area at 300 DPI centred on it. Width 354 and
''' height 472 are rounded first, then left −26 and top 1646 follow, with halves rounding to even.
''' </summary>
Friend Class Class_ZonasPlantillasPasaporteA5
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
        'coordenadas anchor inf der
        m_AnchorLeft = 90
        m_AnchorTop = 1863
        m_AnchorWidth = 123
        m_AnchorHeight = 39
        'Ancho de la zona de busqueda
        AnchoBusqueda = 3
        'Alto de la zona de busqueda
        AltoBusqueda = 4

        m_ROIWidth = AnchoBusqueda / 2.54 * ResolucionDPI
        m_ROIHeight = AltoBusqueda / 2.54 * ResolucionDPI

        m_ROILeft = m_AnchorLeft + (m_AnchorWidth / 2) - (m_ROIWidth / 2)
        m_ROITop = m_AnchorTop + (m_AnchorHeight / 2) - (m_ROIHeight / 2)
    End Sub
End Class

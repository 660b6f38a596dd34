' Copies an AForge blob's measurements, or a bare rectangle's, into a settable record that also
' holds the rectangle's center point, so detected and synthesized boxes share one shape.
Imports AForge
Imports AForge.Imaging

Namespace DigiIdentidad.OMR.Acuses
Class MyBlob
    Public Property ID As Integer
    Public Property BordesDetectados As Boolean
    Public Property Area As Integer
    Public Property CenterOfGravity As AForge.Point
    Public Property Fullness As Double
    Public Property Rectangle As System.Drawing.Rectangle
    Public Property CentroRectangulo As AForge.Point

    Public Sub New(aBlob As Blob)
        ID = aBlob.ID
        Area = aBlob.Area
        CenterOfGravity = aBlob.CenterOfGravity
        Fullness = aBlob.Fullness
        Rectangle = aBlob.Rectangle
        ' The division is floating point, so Left 10 and Width 5 give center X 12.5, not 12.
        CentroRectangulo = New AForge.Point(CSng(aBlob.Rectangle.Left + aBlob.Rectangle.Width / 2), CSng(aBlob.Rectangle.Top + aBlob.Rectangle.Height / 2))
    End Sub

    ''' <summary>
    ''' Builds an entry for a box with no pixel data: ID and Fullness are 0, Area is the whole box
    ''' (20x10 gives 200), and the centroid equals the rectangle center.
    ''' </summary>
    Public Sub New(rect As System.Drawing.Rectangle)
        ID = 0
        Area = rect.Width * rect.Height
        CenterOfGravity = New AForge.Point(CSng(rect.Left + rect.Width / 2), CSng(rect.Top + rect.Height / 2))
        Rectangle = rect
        CentroRectangulo = New AForge.Point(CSng(rect.Left + rect.Width / 2), CSng(rect.Top + rect.Height / 2))
        Fullness = 0
    End Sub
End Class
End Namespace

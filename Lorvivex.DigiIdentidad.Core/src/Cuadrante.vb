' Describes one rectangular zone of an image, referred to by an integer image handle, with a text
' label; the right edge, bottom edge and area are worked out from position and size on each read.
Imports GdPicture9

Friend Class Cuadrante
    Public Sub New()

    End Sub

    Public Property DescriptionZone() As String
    Public Property Left() As Integer
    Public Property Width() As Integer
    Public Property Top() As Integer
    Public Property Height() As Integer
    Public Property PtrParentImage() As Integer

    Public ReadOnly Property Right() As Integer
        Get
            Return Left + Width
        End Get
    End Property

    Public ReadOnly Property Bottom() As Integer
        Get
            Return Top + Height
        End Get
    End Property

    Public ReadOnly Property Area() As Integer
        Get
            Return Width * Height
        End Get
    End Property
End Class

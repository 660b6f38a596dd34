''' <summary>
''' The imaging object of this library. Image handles are shared by every GdPictureImaging of
''' the process, so the caller's images can be read through it.
''' </summary>
Friend Module ModComponenteGdPicture
    Friend ReadOnly oGdPictureImaging As New GdPicture9.GdPictureImaging
End Module

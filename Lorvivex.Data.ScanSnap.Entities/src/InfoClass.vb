''' <summary>
''' Carries two optional version numbers, each Nothing until a caller sets it.
''' </summary>
Public Class InfoClass
    Public Property IFVersion As Integer? = Nothing
    Public Property FileVersion As Integer? = Nothing
End Class

''' <summary>
''' Carries one read-write Boolean Value as event arguments for handlers.
''' </summary>
Public Class BooleanEventArgs
    Inherits EventArgs

    Private _Value As Boolean
    Public Property Value As Boolean
        Get
            Return _Value
        End Get
        Set(ByVal value As Boolean)
            _Value = value
        End Set
    End Property

End Class

''' <summary>
''' Pairs an enum value with display text for WPF binding. Typing ID as [Enum] lets one class serve
''' any enum.
''' </summary>
Public Class AyudaEnumerado
    Implements System.ComponentModel.INotifyPropertyChanged

    Private _ID As [Enum]
    Private _TextoDescriptivo As String

    Public Event PropertyChanged(ByVal sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

    Public Sub New()
    End Sub

    'Enumerado (tipo de elemento) Cada uno de los valores que puede tomar un tipo enumerado
    Public Property ID() As [Enum]
        Get
            Return Me._ID
        End Get
        Set(ByVal value As [Enum])
            Me._ID = value
            ' The name passed must match the property name, or bound controls won't refresh. The
            ' event is raised even when the value is unchanged.
            NotifyPropertyChanged("ID")
        End Set
    End Property

    'Texto descriptivo para cada posible valor de un enumerado. Se introduce manualmente
    Public Property TextoDescriptivo() As String
        Get
            Return Me._TextoDescriptivo
        End Get
        Set(ByVal value As String)
            Me._TextoDescriptivo = value
            NotifyPropertyChanged("TextoDescriptivo")
        End Set
    End Property

    Private Sub NotifyPropertyChanged(ByVal info As String)
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(info))
    End Sub

End Class

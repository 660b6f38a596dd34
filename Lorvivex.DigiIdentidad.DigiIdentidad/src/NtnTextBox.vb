Imports System.ComponentModel
Imports System.Windows.Controls
Imports System.Windows

''' <summary>
''' TextBox that can be marked as highlighted for validation, in the same way as NtnComboBox.
''' </summary>
Class NtnTextBox
    Inherits TextBox
    Implements INotifyPropertyChanged, IHighligh

#Region "Events"

    ''' <summary>
    ''' This event is declared for INotifyPropertyChanged, and it hides any inherited member of
    ''' the same name.
    ''' </summary>
    Public Shadows Event PropertyChanged(obj As Object, e As PropertyChangedEventArgs) Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Evento que se lanza cuando el cambio de estado de la propiedad IsHighLighted cambia
    ''' </summary>
    Public Shared ReadOnly OnHighlightChangeEvent As RoutedEvent = EventManager.RegisterRoutedEvent("OnHighlightChange", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(NtnTextBox))

#End Region

#Region " Properties "

    ''' <summary>
    ''' Campo que nos valida los datos en modo de resaltar un componente <remaks>usado para validación simultanea</remaks>
    ''' </summary>
    Public Shared ReadOnly IsHighlightedProperty As DependencyProperty = DependencyProperty.Register("IsHighlighted", GetType(Boolean), GetType(NtnTextBox), New PropertyMetadata(False, AddressOf OnIsHighlightedChange))

#End Region

#Region " IHighlight Implementation "

    ''' <summary>
    ''' Evento que se lanza cuando el cambio de estado de la propiedad IsHighLighted cambia
    ''' </summary>
    Public Custom Event OnHighlightChange As RoutedEventHandler Implements IHighligh.OnHighlightChange
        AddHandler(value As RoutedEventHandler)
            ' Handlers are stored by the routed event system rather than in a delegate field.
            Me.AddHandler(OnHighlightChangeEvent, value)
        End AddHandler
        RemoveHandler(value As RoutedEventHandler)
            Me.RemoveHandler(OnHighlightChangeEvent, value)
        End RemoveHandler
        RaiseEvent(sender As Object, e As RoutedEventArgs)
            Me.RaiseEvent(e)
        End RaiseEvent
    End Event

    ''' <summary>
    ''' Campo que nos valida los datos en modo de resaltar un componente <remaks>usado para validación simultanea</remaks>
    ''' </summary>
    <DefaultValue(False)> _
    Public Property IsHighlighted As Boolean Implements IHighligh.IsHighlighted
        Get
            Return CBool(GetValue(IsHighlightedProperty))
        End Get
        Set(ByVal value As Boolean)
            SetValue(IsHighlightedProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' WPF calls this only on a real change, so the Boolean's old value is the negation of the
    ''' new one.
    ''' </summary>
    Private Shared Sub OnIsHighlightedChange(sender As DependencyObject, e As DependencyPropertyChangedEventArgs)
        Dim ntntb As NtnTextBox = DirectCast(sender, NtnTextBox)

        If Not IsNothing(ntntb) Then
            ntntb.OnPropertyChanged(New DependencyPropertyChangedEventArgs(IsHighlightedProperty, Not (ntntb.IsHighlighted), ntntb.IsHighlighted))
        End If
    End Sub

#End Region

#Region " IndicadoresAceptar/IndicadoresDescartar "

    ''' <summary>
    ''' What the document editor's XAML binds for this field under the names *Aceptar and
    ''' *Descartar; kept as given.
    ''' </summary>
    Public Shared ReadOnly IndicadoresAceptarProperty As DependencyProperty = DependencyProperty.Register("IndicadoresAceptar", GetType(Object), GetType(NtnTextBox))
    Public Shared ReadOnly IndicadoresDescartarProperty As DependencyProperty = DependencyProperty.Register("IndicadoresDescartar", GetType(Object), GetType(NtnTextBox))

    Public Property IndicadoresAceptar As Object
        Get
            Return GetValue(IndicadoresAceptarProperty)
        End Get
        Set(ByVal value As Object)
            SetValue(IndicadoresAceptarProperty, value)
        End Set
    End Property

    Public Property IndicadoresDescartar As Object
        Get
            Return GetValue(IndicadoresDescartarProperty)
        End Get
        Set(ByVal value As Object)
            SetValue(IndicadoresDescartarProperty, value)
        End Set
    End Property

#End Region

End Class

Imports System.ComponentModel
Imports System.Reflection
Imports System.Windows.Controls
Imports System.Windows

''' <summary>
''' ComboBox que es capaz de resaltarse ante un evento de validación
''' </summary>
<Obfuscation(Feature:="renaming", ApplyToMembers:=True)> _
<Obfuscation(Feature:="properties renaming")> _
Class NtnComboBox
    Inherits ComboBox
    Implements INotifyPropertyChanged, IHighligh

    ''' <summary>
    ''' This event is declared for INotifyPropertyChanged, and it hides any inherited member of
    ''' the same name rather than overriding it.
    ''' </summary>
    Public Shadows Event PropertyChanged(obj As Object, e As PropertyChangedEventArgs) Implements INotifyPropertyChanged.PropertyChanged

#Region " Properties "

    ''' <summary>
    ''' Campo que nos valida los datos en modo de resaltar un componente <remaks>usado para validación simultanea</remaks>
    ''' </summary>
    Public Shared ReadOnly IsHighlightedProperty As DependencyProperty = DependencyProperty.Register("IsHighlighted", GetType(Boolean), GetType(NtnComboBox), New PropertyMetadata(False, AddressOf OnIsHighlightedChange))

    ''' <summary>
    ''' Evento que se lanza cuando el cambio de estado de la propiedad IsHighLighted cambia
    ''' </summary>
    Public Shared ReadOnly OnHighlightChangeEvent As RoutedEvent = EventManager.RegisterRoutedEvent("OnHighlightChange", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(NtnComboBox))

    ''' <summary>
    ''' These are plain CLR properties, not dependency properties. They reach the inner text box
    ''' only in OnGotFocus, so a change made while the combo already has focus applies on the
    ''' next focus.
    ''' </summary>
    Public Property MaxLength As Integer
    Public Property CharacterCasing As System.Windows.Controls.CharacterCasing

    ''' <summary>
    ''' Referencia a la textbox interna
    ''' </summary>
    ''' <remarks>Acceder siempre a ella a través de esta propiedad</remarks>
    Public Property InnerTextboxReference As TextBox

#End Region

    Protected Overrides Sub OnGotFocus(e As RoutedEventArgs)
        MyBase.OnGotFocus(e)

        ' PART_EditableTextBox exists only in the editable template. Otherwise this is Nothing
        ' and nothing is copied.
        Dim tb As TextBox = DirectCast(Me.GetTemplateChild("PART_EditableTextBox"), TextBox)

        If Not IsNothing(tb) Then
            tb.MaxLength = Me.MaxLength
            tb.CharacterCasing = Me.CharacterCasing
        End If
    End Sub

#Region " IHighlight Implementation "

    ''' <summary>
    ''' Evento que se lanza cuando el cambio de estado de la propiedad IsHighLighted cambia
    ''' </summary>
    Public Custom Event OnHighlightChange As RoutedEventHandler Implements IHighligh.OnHighlightChange
        AddHandler(value As RoutedEventHandler)
            ' Handlers go to the element's routed event store, so they follow routed rules
            ' such as bubbling and Handled.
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
    ''' WPF calls this only when the value really changes. For a Boolean, the old value is
    ''' therefore the negation of the new one, which is what the rebuilt arguments below pass.
    ''' </summary>
    Private Shared Sub OnIsHighlightedChange(sender As DependencyObject, e As DependencyPropertyChangedEventArgs)
        Dim ntncb As NtnComboBox = DirectCast(sender, NtnComboBox)

        If Not IsNothing(ntncb) Then
            ntncb.OnPropertyChanged(New DependencyPropertyChangedEventArgs(IsHighlightedProperty, Not (ntncb.IsHighlighted), ntncb.IsHighlighted))
        End If
    End Sub

#End Region

    Public Overrides Sub OnApplyTemplate()
        MyBase.OnApplyTemplate()
        Dim tb As TextBox = DirectCast(GetTemplateChild("PART_EditableTextBox"), TextBox)

        ' Windows 8 reports NT version 6.2. Vista (6.0) and 7 (6.1) fail this test and keep
        ' their current style.
        If IsWindows8OrNewer() Then
            Dim highlightStyle As Style = DirectCast(Me.TryFindResource("HighlightFocusComboBoxWIN8"), Style)

            ' The style is replaced only if the resource is found; otherwise the existing
            ' style stays.
            If Not IsNothing(highlightStyle) Then
                Me.Style = highlightStyle
            End If
        End If

        If Not IsNothing(tb) Then
            Me.InnerTextboxReference = tb
            ' ProcessTextBox needs InnerTextboxReference to be set, so it runs only inside
            ' this check.
            Me.ProcessTextBox()
        End If
    End Sub

    Private Sub ProcessTextBox()
        Me.InnerTextboxReference.CaretBrush = Media.Brushes.White
        Me.InnerTextboxReference.SelectionBrush = Media.Brushes.Blue
    End Sub

    Private Function IsWindows8OrNewer() As Boolean
        Dim os As OperatingSystem = Environment.OSVersion

        Return (os.Platform = PlatformID.Win32NT) And ((os.Version.Major > 6) Or ((os.Version.Major = 6) And (os.Version.Minor >= 2)))
    End Function

#Region " IndicadoresAceptar/IndicadoresDescartar "

    ''' <summary>
    ''' What the document editor's XAML binds for this field under the names *Aceptar and
    ''' *Descartar; kept as given.
    ''' </summary>
    Public Shared ReadOnly IndicadoresAceptarProperty As DependencyProperty = DependencyProperty.Register("IndicadoresAceptar", GetType(Object), GetType(NtnComboBox))
    Public Shared ReadOnly IndicadoresDescartarProperty As DependencyProperty = DependencyProperty.Register("IndicadoresDescartar", GetType(Object), GetType(NtnComboBox))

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

' Extends the WPF DatePicker with a localized watermark, a Boolean highlight flag backed by a
' dependency property, a bubbling routed event, and hover colors for its inner text box.
' OnApplyTemplate finds the DatePickerTextBox with a depth-first visual tree search. It then saves
' that text box's brushes and font weight into private properties and copies Texto into the
' watermark. OnMouseEnter recolors the text box and OnMouseLeave writes the saved values back.
' IndicadoresAceptar and IndicadoresDescartar only store and return untyped values.
Imports System.ComponentModel
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows
Imports System.Windows.Input
Imports System.Windows.Media
Imports System.Windows.Media.Animation
Imports System.Reflection
Imports System.Windows.Threading
Imports Lorvivex.DigiIdentidad.Localization
Imports Lorvivex.DigiIdentidad.Localization.Extends
Imports Lorvivex.DigiIdentidad.Core.Helpers

<Obfuscation(Feature:="renaming", ApplyToMembers:=True)>
<Obfuscation(Feature:="properties renaming")>
Friend Class NtnDatePicker
    Inherits DatePicker
    Implements INotifyPropertyChanged
    Implements IHighligh

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Handlers go into the element's routed event store under OnHighlightChangeEvent, so
    ''' subscriptions made in XAML and in code share one list. Raising ignores sender and routes e,
    ''' which must already have its RoutedEvent set.
    ''' </summary>
    Public Custom Event OnHighlightChange As RoutedEventHandler Implements IHighligh.OnHighlightChange
        AddHandler(ByVal value As RoutedEventHandler)
            Me.AddHandler(OnHighlightChangeEvent, value)
        End AddHandler
        RemoveHandler(ByVal value As RoutedEventHandler)
            Me.RemoveHandler(OnHighlightChangeEvent, value)
        End RemoveHandler
        RaiseEvent(ByVal sender As Object, ByVal e As RoutedEventArgs)
            Me.RaiseEvent(e)
        End RaiseEvent
    End Event

    ''' <summary>
    ''' Defaults to False, and every change to the value runs OnIsHighlightedChange.
    ''' </summary>
    Public Shared ReadOnly IsHighlightedProperty As DependencyProperty = DependencyProperty.Register("IsHighlighted", GetType(Boolean), GetType(NtnDatePicker), New PropertyMetadata(False, AddressOf OnIsHighlightedChange))
    ''' <summary>
    ''' Because the strategy is Bubble, handlers on ancestor elements also receive the event unless
    ''' a handler marks it handled.
    ''' </summary>
    Public Shared ReadOnly OnHighlightChangeEvent As RoutedEvent = EventManager.RegisterRoutedEvent("OnHighlightChange", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(NtnDatePicker))

    <DefaultValue(False)>
    Public Property IsHighlighted As Boolean Implements IHighligh.IsHighlighted
        Get
            Return GetValue(IsHighlightedProperty)
        End Get
        Set(ByVal value As Boolean)
            SetValue(IsHighlightedProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' Runs after the value is stored, so Control.IsHighlighted already holds the new value. Since
    ''' the property is Boolean, a change always flips it, so the old value is rebuilt as the
    ''' negation: a change to True reports False to True.
    ''' </summary>
    Private Shared Sub OnIsHighlightedChange(sender As DependencyObject, e As DependencyPropertyChangedEventArgs)
        Dim Control As NtnDatePicker = CType(sender, NtnDatePicker)
        If IsNothing(Control) = False Then
            Control.OnPropertyChanged(New DependencyPropertyChangedEventArgs(IsHighlightedProperty, Not Control.IsHighlighted, Control.IsHighlighted))
        End If
    End Sub

    ''' <summary>
    ''' Holds the text box's look as captured by saveOriginalStyle. The values are typed as Object,
    ''' so RestorOriginalStyle relies on implicit conversion back to brushes and FontWeight.
    ''' </summary>
    Private Property p_CaretBrush As Object
    Private Property p_SelectionBrush As Object
    Private Property p_Background As Object
    Private Property p_Foreground As Object
    Private Property p_BorderBrush As Object
    Private Property p_FontWeight As Object

    ''' <summary>
    ''' The default is the localized string read once, when the shared field is initialized; only an
    ''' explicit set changes Texto afterwards.
    ''' </summary>
    Public Shared TextoProperty As DependencyProperty = DependencyProperty.Register("Texto", GetType(String), GetType(NtnDatePicker), New PropertyMetadata(LocalizeResources.GetString(ResourceKeys.ntnDatePicker_TextoProperty_Texto)))
    Public Property Texto As String
        Get
            Return DirectCast(GetValue(TextoProperty), String)
        End Get
        Set(ByVal value As String)
            SetValue(TextoProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' The base call builds the new visual tree first, so the search below finds the
    ''' DatePickerTextBox of the template just applied.
    ''' </summary>
    Public Overrides Sub OnApplyTemplate()
        MyBase.OnApplyTemplate()

        Dim Content As DatePickerTextBox = GetChildOfType(Of DatePickerTextBox)(Me)
        If IsNothing(Content) = False Then
            ' The capture happens before any hover, so OnMouseLeave restores the template's own
            ' look rather than the hover colors.
            Me.saveOriginalStyle(Content)
            ' Watermark is found by reflection, including non-public instance members. Texto is
            ' copied only at this point, so a Texto set later reaches the watermark at the next
            ' template application.
            Dim mywatermarkproperty = Content.GetType.GetProperty("Watermark", BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance)
            mywatermarkproperty.SetValue(Content, Texto, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Sets local values on the text box, which override the template and style values until
    ''' OnMouseLeave writes the saved values back.
    ''' </summary>
    Protected Overrides Sub OnMouseEnter(ByVal e As MouseEventArgs)
        MyBase.OnMouseEnter(e)
        Dim Content As DatePickerTextBox = GetChildOfType(Of DatePickerTextBox)(Me)
        If IsNothing(Content) = False Then
            Content.CaretBrush = Brushes.White
            Content.SelectionBrush = Brushes.Blue
            Content.Background = Brushes.DeepSkyBlue
            Content.Foreground = Brushes.White
            Content.BorderBrush = Brushes.White
            Content.FontWeight = FontWeights.Bold
        End If
    End Sub

    ''' <summary>
    ''' Writes back the values captured at the last template application, so any change made to
    ''' these six text box properties since then is replaced.
    ''' </summary>
    Protected Overrides Sub OnMouseLeave(ByVal e As MouseEventArgs)
        MyBase.OnMouseLeave(e)
        Dim Content As DatePickerTextBox = GetChildOfType(Of DatePickerTextBox)(Me)
        If IsNothing(Content) = False Then
            Me.RestorOriginalStyle(Content)
        End If
    End Sub

    ''' <summary>
    ''' Searches depth-first in pre-order, testing each child before its own subtree, and the first
    ''' match wins. A T nested inside the first child is returned before a T that is the second
    ''' child. Returns Nothing for a Nothing root or when no descendant is a T.
    ''' </summary>
    Private Shared Function GetChildOfType(Of T As DependencyObject)(ByVal depObj As DependencyObject) As Object
        If IsNothing(depObj) Then Return Nothing

        For i As Integer = 0 To VisualTreeHelper.GetChildrenCount(depObj) - 1
            Dim child As DependencyObject = VisualTreeHelper.GetChild(depObj, i)
            Dim result As T = TryCast(child, T)
            Dim tmp As Object = If(result IsNot Nothing, result, GetChildOfType(Of T)(child))
            If Not IsNothing(tmp) Then Return tmp
        Next
        Return Nothing
    End Function

    Private Sub saveOriginalStyle(tb As DatePickerTextBox)
        Me.p_CaretBrush = tb.CaretBrush
        Me.p_SelectionBrush = tb.SelectionBrush
        Me.p_Background = tb.Background
        Me.p_Foreground = tb.Foreground
        Me.p_BorderBrush = tb.BorderBrush
        Me.p_FontWeight = tb.FontWeight
    End Sub

    Private Sub RestorOriginalStyle(tb As DatePickerTextBox)
        tb.CaretBrush = Me.p_CaretBrush
        tb.SelectionBrush = Me.p_SelectionBrush
        tb.Background = Me.p_Background
        tb.Foreground = Me.p_Foreground
        tb.BorderBrush = Me.p_BorderBrush
        tb.FontWeight = Me.p_FontWeight
    End Sub

#Region " IndicadoresAceptar/IndicadoresDescartar "

    ''' <summary>
    ''' What the document editor's XAML binds for this field under the names *Aceptar and
    ''' *Descartar; kept as given.
    ''' </summary>
    Public Shared ReadOnly IndicadoresAceptarProperty As DependencyProperty = DependencyProperty.Register("IndicadoresAceptar", GetType(Object), GetType(NtnDatePicker))
    Public Shared ReadOnly IndicadoresDescartarProperty As DependencyProperty = DependencyProperty.Register("IndicadoresDescartar", GetType(Object), GetType(NtnDatePicker))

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

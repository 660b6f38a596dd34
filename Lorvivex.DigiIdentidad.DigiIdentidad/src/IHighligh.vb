Imports System.Windows

''' <summary>
''' A field of the document editor that can be highlighted for validation (NtnTextBox, NtnComboBox,
''' NtnDatePicker). The editor marks and clears fields through IsHighlighted.
''' </summary>
Public Interface IHighligh
    Event OnHighlightChange As RoutedEventHandler
    Property IsHighlighted As Boolean
End Interface

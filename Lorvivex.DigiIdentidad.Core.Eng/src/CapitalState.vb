''' <summary>
''' A capital city and its state, copied out of the engine's city-state dictionary by
''' DictionaryCaptitalStates. Like Nation, it orders by Name only.
''' </summary>
<Global.System.Runtime.InteropServices.Guid("4E0B7C21-6A57-4F2B-9C3E-1D8A5F0B2C64")> _
Public Class CapitalState
    Implements ICapitalState

    Public Function CompareTo(ByVal obj As Object) As Integer Implements ICapitalState.CompareTo
        Dim other As ICapitalState = DirectCast(obj, CapitalState)
        Return String.Compare(Me.Name, other.Name)
    End Function
    Public Property Name As String Implements ICapitalState.Name
    Public Property State As String Implements ICapitalState.State
End Class

''' <summary>
''' Holds a nation's name, nationality and trigram, and orders nations by Name with String.Compare,
''' which is culture- and case-sensitive. CompareTo accepts only Nation objects; any other type
''' throws InvalidCastException.
''' </summary>
<Global.System.Runtime.InteropServices.Guid("7924F9E1-CC40-4AE4-984A-E8024D6FDC57")> _
Public Class Nation
    Implements INation

    Public Function CompareTo(ByVal obj As Object) As Integer Implements INation.CompareTo
        Dim other As INation = DirectCast(obj, Nation)
        Return String.Compare(Me.Name, other.Name)
    End Function
    Public Property Name As String Implements INation.Name
    Public Property Nationality As String Implements INation.Nationality
    Public Property Trigram As String Implements INation.Trigram
End Class

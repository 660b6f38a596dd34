' Lists a type's properties through reflection.
Imports System.Reflection

Public Class Helper
    Public Function GetPropNames(ByVal type As Type) As PropertyInfo()
        ' Without binding flags, only public instance and static properties come back.
        Return type.GetProperties()
    End Function
End Class

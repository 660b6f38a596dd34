' Copies an OMR ZonaImagen's Izda, Ancho, Arriba and Alto into the Left, Width, Top and Height of
' an ImageZone. Outside this assembly that copy can only be made through the explicit CType
' conversion, because the constructor is Friend.
Imports Lorvivex.DigiIdentidad.OMR.Acuses
<Global.System.Runtime.InteropServices.Guid("61F27FBF-8309-49B8-B9A2-902200920A3E")> _
Public Class ImageZone
    Public Property Left As Integer = 0
    Public Property Width As Integer = 0
    Public Property Top As Integer = 0
    Public Property Height As Integer = 0
    Friend Sub New(ZonaImagen As ZonaImagen)
        Me.Left = ZonaImagen.Izda
        Me.Width = ZonaImagen.Ancho
        Me.Top = ZonaImagen.Arriba
        Me.Height = ZonaImagen.Alto
    End Sub
    Public Overloads Shared Narrowing Operator CType(ByVal element As ZonaImagen) As ImageZone
        Return New ImageZone(element)
    End Operator
End Class

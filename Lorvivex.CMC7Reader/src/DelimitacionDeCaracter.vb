''' <summary>
''' Box of one character found by DelimitadorDeCaracteres, in pixels of ParentImage.
''' </summary>
Friend Class DelimitacionDeCaracter
    Friend Property ParentImage As Integer
    Friend Property Left As Integer
    Friend Property Top As Integer
    Friend Property Width As Integer
    Friend Property Height As Integer
End Class

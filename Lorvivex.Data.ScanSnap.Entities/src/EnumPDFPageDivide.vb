''' <summary>
''' Divide is Shared, so one value applies to every caller in the process. It starts as Nothing.
''' </summary>
Public Class EnumPDFPageDivide
    ''' <summary>
    ''' Output file divisions is 0 or null 
    ''' or = page number amount can be inform 
    ''' &lt; 0
    ''' </summary>
    Public Shared Property Divide As Integer? = Nothing
End Class
